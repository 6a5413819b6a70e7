# fltools.dll stand-in (the suite's native helper library): fltools.c -> $(OUT)/fltools.dll and
# fltools32.dll (the names the code declares and LoadLibrary's by path; 005 also reads the file's
# version), plus libfltools.so / libfltools32.so, the names Mono also probes.
FLTOOLS := $(OUT)/fltools.dll $(OUT)/fltools32.dll $(OUT)/libfltools.so $(OUT)/libfltools32.so
all: $(FLTOOLS)
$(FLTOOLS): fltools.c palette.h win32_common.h
	@mkdir -p $(OUT)
	$(CC) $(CFLAGS) -o $@ fltools.c -ldl -lpthread
