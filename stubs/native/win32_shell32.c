/* Stand-in for shell32.dll (Windows): SHChangeNotify, which tells the (absent) Explorer that something changed. */
#define EXPORT __attribute__((visibility("default")))

/* No shell here listens for change notices: nothing to tell. */
EXPORT void SHChangeNotify(int event, unsigned flags, const void *item1, const void *item2) { }
