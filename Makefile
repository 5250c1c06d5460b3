# Builds MonoScan-2000, its tests and the stand-ins of stubs/, runs the tests, starts the program.
PROGRAM = src/bin/Debug/net48
TESTS = tests/bin/Debug/net48
CONTROLLER = $(CURDIR)/stubs/Controller/bin/Debug/net48/MonoScanController.exe
RUN = env MONO_IOMAP=all LD_PRELOAD=$(CURDIR)/stubs/libserialline.so
XVFB = $(if $(DISPLAY),,xvfb-run -a)

build:
	dotnet build tests/MonoScan2000.Tests.vbproj
	gcc -Wall -shared -fPIC -o stubs/libserialline.so stubs/serialline.c -ldl
	gcc -Wall -shared -fPIC -o $(PROGRAM)/libMonoScandrv.so stubs/MonoScandrv.c
	cp $(PROGRAM)/libMonoScandrv.so $(TESTS)/

test: build
	$(XVFB) $(RUN) dotnet test --no-build tests/MonoScan2000.Tests.vbproj

# The controller stand-in answers on Com3 in the program's folder while the program runs.
start: build
	cd $(PROGRAM) && { socat PTY,link=Com3,raw,echo=0 EXEC:"mono $(CONTROLLER)" & \
	  $(XVFB) $(RUN) mono MonoScan2000.exe; kill $$!; }
