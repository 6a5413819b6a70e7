# Windows API stand-ins (kernel32, user32, gdi32, shell32, mpr): win32_*.c -> $(OUT)/lib<name>.so
#
# How Mono 6.8 (this machine) finds them (tested):
# - Lib "user32" / "user32.dll", "shell32.dll", "mpr.dll", "kernel32" (no .dll): Mono probes
#   lib<name>.so beside the calling assembly, so libuser32.so, libshell32.so, libmpr.so,
#   libkernel32.so reach these files with no config.
# - Lib "kernel32.dll" does NOT: /etc/mono/config has <dllmap dll="i:kernel32.dll"> holding only
#   dllentries (CopyMemory, ...), and Mono then sends EVERY kernel32.dll function to "__Internal"
#   (EntryPointNotFoundException, or a lucky hit only if libkernel32.so was already loaded).
#   An assembly that declares Lib "kernel32.dll" ships its own config beside it
#   (App.config -> X.exe.config, or X.dll.config) holding
#     <dllmap dll="i:kernel32.dll" target="libkernel32.so" />
#   The per-assembly map wins over the global one; the target is then found beside the assembly.
# - Lib "gdi32" / "gdi32.dll" is mapped globally to libgdiplus: the calling assembly's config maps
#     <dllmap dll="i:gdi32.dll" target="libgdi32.so" /> (and dll="i:gdi32" likewise).
# - Entry names: a VB Declare (Ansi, Unicode or Auto) binds the exact name it gives (plain or the
#   A/W alias) and passes ByVal String as UTF-8; a StringBuilder arrives in the declared charset
#   (UTF-16 for Declare Unicode). A DllImport CharSet.Unicode without ExactSpelling binds NameW first
#   (UTF-16); CharSet Ansi/None binds Name then NameA (UTF-8). So here: Name and NameA take UTF-8,
#   NameW takes UTF-16; only GlobalGetAtomName (plain) writes UTF-16, for 005's Declare Unicode.
# - GetLastError: the stand-ins also set errno, which Mono hands to Marshal.GetLastWin32Error.
WIN32_LIBS := $(OUT)/libkernel32.so $(OUT)/libuser32.so $(OUT)/libgdi32.so $(OUT)/libshell32.so $(OUT)/libmpr.so
all: $(WIN32_LIBS)
$(WIN32_LIBS): $(OUT)/lib%.so: win32_%.c win32_common.h
	@mkdir -p $(OUT)
	$(CC) $(CFLAGS) -o $@ $< -ldl -lpthread
