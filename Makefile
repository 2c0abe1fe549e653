# make test: builds the three programs and the stand-ins in stubs/, then runs all tests.
# make tpfmanager | make sbchart FILE=<file> | make belsanix FILE=<file>: starts a program.
bin = bin/Debug/net48
# Mono with the stand-ins: Notepad on PATH, kernel32's INI calls, backslash paths; a display when none is set.
run = $(if $(DISPLAY),,xvfb-run -a) env PATH="$(CURDIR)/stubs:$$PATH" LD_LIBRARY_PATH="$(CURDIR)/stubs/kernel32" MONO_IOMAP=all

.PHONY: build test tpfmanager sbchart belsanix

stubs/kernel32/libkernel32.so: stubs/kernel32/kernel32.c
	gcc -shared -fPIC -O2 -Wall -o $@ $<

build: stubs/kernel32/libkernel32.so
	dotnet build Programs.slnx

test: build
	stubs/cdrive
	$(run) TMPDIR=/C:/tmp dotnet test Programs.slnx --no-build

tpfmanager: build
	stubs/cdrive
	cd / && $(run) TMPDIR=/C:/tmp mono "$(CURDIR)/001_TPFManager/src/$(bin)/TPFManager.exe"

sbchart: build
	$(run) mono 002_Chart/src/$(bin)/sbchart.exe $(FILE)

belsanix: build
	$(run) mono 003_TextViewer/src/Text_Viewer/$(bin)/belsanix.exe $(FILE)
