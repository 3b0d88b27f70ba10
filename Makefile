.PHONY: test run

APP := 002_TestCommTest/src/bin/Debug/net48/TestCommTest.exe
USER32 := $(CURDIR)/stubs/user32/libuser32.so

test: $(USER32)
# -noreset: Xvfb resets when its last client leaves, and a test host connecting then fails.
	dotnet build TestComm.slnx
	xvfb-run -a -s -noreset dotnet test TestComm.slnx --no-build -e LD_PRELOAD=$(USER32)

run: $(USER32)
	LD_PRELOAD=$(USER32) mono $(APP)

$(USER32): stubs/user32/user32.c
	gcc -shared -fPIC -O2 -Wl,-soname,libuser32.so -o $@ $< -lX11
