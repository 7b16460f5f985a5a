# make test: builds both parts, the example and the stand-ins, then runs every test under Mono.
NUNIT = $(or $(NUGET_PACKAGES),$(HOME)/.nuget/packages)/nunit.runners/2.6.4/tools/nunit-console.exe
export MONO_IOMAP = all
# UpdateAgent starts regsvr32.exe for a patch's REGISTER lines: the stand-in in stubs/regsvr32.
export PATH := $(CURDIR)/stubs/regsvr32:$(PATH)

build:
	dotnet build UpdateAgent.slnx

test: build
	xvfb-run -a mono $(NUNIT) -nologo SharedCode/src/bin/Debug/net48/SharedCode.dll \
		UpdateAgent/test/bin/Debug/net48/UpdateAgentTest.dll
