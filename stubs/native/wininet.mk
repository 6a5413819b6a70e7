# wininet.dll stand-in (FTP over a socket): wininet.c -> $(OUT)/libwininet.so, the name Mono probes beside the
# calling assembly for Lib "wininet" and "wininet.dll" (no global dllmap names it), and wininet.dll.
WININET := $(OUT)/libwininet.so $(OUT)/wininet.dll
all: $(WININET)
$(WININET): wininet.c win32_common.h
	@mkdir -p $(OUT)
	$(CC) $(CFLAGS) -Wno-format-truncation -o $@ wininet.c -lpthread
