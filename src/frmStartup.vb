''' <summary>
''' The welcome dialog shown on the first start and from the Help button.
''' </summary>
Public Class frmStartup

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
End Class
