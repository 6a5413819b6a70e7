# Drawing engine stand-in (flengine.dll / fleng32.dll): flengine*.c -> one library copied under the names Mono 6.8
# loads for Lib "flengine.dll"/"fleng32.dll" (the file itself) and "flengine"/"fleng32" (lib<name>.so).
# Each name is its own copy in the process; all copies share one state (see shared_init in flengine.c).
FLENGINE_SRC := flengine.c flengine_red.c flengine_w.c
FLENGINE_NAMES := flengine.dll libflengine.so fleng32.dll libfleng32.so
all: $(addprefix $(OUT)/,$(FLENGINE_NAMES))
$(OUT)/flengine.dll: $(FLENGINE_SRC) flengine.h palette.h
	@mkdir -p $(OUT)
	$(CC) $(CFLAGS) -fvisibility=hidden -Wno-misleading-indentation -Wno-format-truncation -o $@ $(FLENGINE_SRC) -ldl -Wl,-Bsymbolic
$(addprefix $(OUT)/,$(filter-out flengine.dll,$(FLENGINE_NAMES))): $(OUT)/flengine.dll
	cp -f $< $@
