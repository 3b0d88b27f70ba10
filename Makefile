APP := 002_TestCommTest/src/bin/Debug/net48/TestCommTest.exe

test:
	dotnet build TestComm.slnx
	xvfb-run -a dotnet test TestComm.slnx --no-build

run:
	mono $(APP)
