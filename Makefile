# make test: build the program, the stand-ins and the tests, and run the tests under Mono.
# make run:  build and start the program on the current display.
XUNIT := $(HOME)/.nuget/packages/xunit.runner.console/2.9.3/tools/net472
export MONO_IOMAP = all
# libiomap.so (stubs/iomap.c) does the same for the files libgdiplus opens itself.
# Under Xvfb when no display is set.
DISPLAYRUN := $(if $(DISPLAY),,xvfb-run -a)

build:
	dotnet build src/Scan.vbproj -nologo -v q -clp:NoSummary
	$(MAKE) -C stubs OUT=$(CURDIR)/bin

test: build
	dotnet build tests/ScanTests/ScanTests.vbproj -nologo -v q -clp:NoSummary
	$(MAKE) -C stubs OUT=$(CURDIR)/tests/ScanTests/bin
	# The runner sits beside the tests, so that the program's folder (Application.StartupPath) is theirs.
	cp $(XUNIT)/*.exe $(XUNIT)/*.dll $(XUNIT)/*.config tests/ScanTests/bin/
	cd tests/ScanTests/bin && HOME=$$(mktemp -d) LD_PRELOAD=$(CURDIR)/tests/ScanTests/bin/libiomap.so $(DISPLAYRUN) mono xunit.console.exe ScanTests.dll -noshadow

run: build
	cd bin && LD_PRELOAD=$(CURDIR)/bin/libiomap.so $(DISPLAYRUN) mono Scan.exe

.PHONY: build test run
