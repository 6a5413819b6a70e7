# Builds the whole suite into bin/ (native stand-ins included) and runs every test under Xvfb.
#   make        build everything
#   make test   build, then run every test project under Xvfb
#   ./run.sh NAME [args]   start bin/NAME.exe under Mono (see README)
SHELL := /bin/bash
BIN := bin

.PHONY: all build native test clean
all: build

native:
	@mkdir -p $(BIN)
	@if [ -f stubs/native/Makefile ]; then $(MAKE) -s -C stubs/native install BIN=$(abspath $(BIN)); fi

build: native
	dotnet build Suite.sln -nologo -v q

# Each test project in turn, on a display of its own.
TESTS := $(sort $(wildcard tests/*/*.vbproj tests/*/*.csproj))
test: build
	@rc=0; for p in $(TESTS); do ./stubs/xvfb-run.sh timeout 900 dotnet test $$p --no-build -nologo || rc=1; done; exit $$rc

clean:
	rm -rf $(BIN) */src/obj tests/*/bin tests/*/obj stubs/*/obj
