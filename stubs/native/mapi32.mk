# Simple MAPI stand-in (mapi32.dll): mapi32.c -> the file itself for Lib "mapi32.dll" and libmapi32.so for Lib "mapi32".
# Mail "sent" lands as .eml files in the outbox folder named by MAPI_OUTBOX (see the top of mapi32.c).
MAPI32_NAMES := mapi32.dll libmapi32.so
all: $(addprefix $(OUT)/,$(MAPI32_NAMES))
$(OUT)/mapi32.dll: mapi32.c
	@mkdir -p $(OUT)
	$(CC) $(CFLAGS) -fvisibility=hidden -o $@ $< -lpthread
$(OUT)/libmapi32.so: $(OUT)/mapi32.dll
	cp -f $< $@
