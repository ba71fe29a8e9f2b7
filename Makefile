# Builds the program, its stand-ins and the tests; `make test` runs the tests, `make run ARGS=...`
# starts the program (under Xvfb where no display is set).
BIN = src/bin/Debug/net48
export LD_LIBRARY_PATH := $(CURDIR)/stubs$(if $(LD_LIBRARY_PATH),:$(LD_LIBRARY_PATH))

stubs/libuser32.so: stubs/user32.c
	gcc -shared -fPIC -o $@ $<

build: stubs/libuser32.so
	dotnet build src/PhotoStacker.vbproj
	dotnet build stubs/UpdateServer/UpdateServer.vbproj

test: build
	xvfb-run -a dotnet test tests/PhotoStacker.Tests.vbproj

run: build
	$(if $(DISPLAY),,xvfb-run -a) mono "$(BIN)/Photo Stacker.exe" $(ARGS)

.PHONY: build test run
