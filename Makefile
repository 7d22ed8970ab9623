# make test: builds the card's stand-in (stubs/), both libraries, the demo and their tests, and runs the tests.
# make demo: builds and starts the demo against the stand-in (under Xvfb where there is no screen).
export LD_LIBRARY_PATH := $(CURDIR)/stubs
export I87124_BUS := $(CURDIR)/stubs/bus.txt
SCREEN = $(if $(DISPLAY),,xvfb-run -a)
RUNNER = $(or $(NUGET_PACKAGES),$(HOME)/.nuget/packages)/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
TESTS = I87124_CSharp_CE6/tests/bin/Debug/net48/I87124_CSharp_CE6.Tests.dll \
        I87124_DotNET/tests/bin/Debug/net48/I87124_DotNET.Tests.dll \
        Demo1_VB2005/tests/bin/Debug/net48/Demo1VB2005.Tests.dll

.PHONY: test demo

stubs/%.dll: stubs/i87124_stub.c
	gcc -Wall -shared -fPIC -o $@ $<

test: stubs/I87124_eVC.dll stubs/I87124_VCPP.dll
	dotnet build I87124_CSharp_CE6/tests
	dotnet build I87124_DotNET/tests
	dotnet build Demo1_VB2005/tests
	xvfb-run -a mono $(RUNNER) $(TESTS) -parallel none

demo: stubs/I87124_eVC.dll
	dotnet build Demo1_VB2005/src
	$(SCREEN) mono Demo1_VB2005/src/bin/Debug/net48/Demo1VB2005.exe
