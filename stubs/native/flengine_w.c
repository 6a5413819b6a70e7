/* Stands in for the drawing engine flengine.dll / fleng32.dll: the ...W entries (Declare Unicode aliases):
   string arguments arrive as UTF-8, StringBuilder buffers are UTF-16 (uint16_t). */
#include "flengine.h"

/* Mono copies a VB ByVal String (VBByRefStr) back after the call, reading as many UTF-8 bytes as the string had
   characters; a non-ASCII string would be cut inside a character and throw. Each non-ASCII character of the
   copy is turned into '?' (two for a surrogate pair), so it comes back as long as it was. */
static void vbfix(const char *s)
{
    if (!s) return;
    unsigned char *p = (unsigned char *)s, *o = p; int ascii = 1;
    for (unsigned char *q = p; *q; q++) if (*q >= 0x80) { ascii = 0; break; }
    if (ascii) return;
    while (*p) {
        if (*p < 0x80) { *o++ = *p++; continue; }
        int k = (*p >= 0xF0) ? 4 : (*p >= 0xE0) ? 3 : 2;
        for (int i = 1; i < k; i++) if (!p[i]) { k = i; break; }
        *o++ = '?'; if (k == 4) *o++ = '?';
        p += k;
    }
    *o = 0;
}

int AddRedlineReference(int a, const char *b, int c);
EXPORT int AddRedlineReferenceW(int a, const char *b, int c) { int o = g_wide; g_wide = 1; int r = AddRedlineReference(a,b,c); g_wide = o; vbfix(b); return r; }
int CreateRedLayer(int a, const char *b, int c, int d);
EXPORT int CreateRedLayerW(int a, const char *b, int c, int d) { int o = g_wide; g_wide = 1; int r = CreateRedLayer(a,b,c,d); g_wide = o; vbfix(b); return r; }
int CreateRedlineGroup(int a, const char *b, const char *c, const char *d, int e, int f);
EXPORT int CreateRedlineGroupW(int a, const char *b, const char *c, const char *d, int e, int f) { int o = g_wide; g_wide = 1; int r = CreateRedlineGroup(a,b,c,d,e,f); g_wide = o; vbfix(b); vbfix(c); vbfix(d); return r; }
int DeleteLinkSymbolFromFile(int a, const char *b);
EXPORT int DeleteLinkSymbolFromFileW(int a, const char *b) { int o = g_wide; g_wide = 1; int r = DeleteLinkSymbolFromFile(a,b); g_wide = o; vbfix(b); return r; }
int DeleteRedEntity(int a, const char *b, int c);
EXPORT int DeleteRedEntityW(int a, const char *b, int c) { int o = g_wide; g_wide = 1; int r = DeleteRedEntity(a,b,c); g_wide = o; vbfix(b); return r; }
int DeleteRedSymbolFromFile(int a, const char *b);
EXPORT int DeleteRedSymbolFromFileW(int a, const char *b) { int o = g_wide; g_wide = 1; int r = DeleteRedSymbolFromFile(a,b); g_wide = o; vbfix(b); return r; }
int DeleteRedlineGroup(int a, const char *b, int c, int d);
EXPORT int DeleteRedlineGroupW(int a, const char *b, int c, int d) { int o = g_wide; g_wide = 1; int r = DeleteRedlineGroup(a,b,c,d); g_wide = o; vbfix(b); return r; }
int DoDragDropLinkSymbol(int a, int b, const char *c, double d, const char *e, double f, const char *g, int h);
EXPORT int DoDragDropLinkSymbolW(int a, int b, const char *c, double d, const char *e, double f, const char *g, int h) { int o = g_wide; g_wide = 1; int r = DoDragDropLinkSymbol(a,b,c,d,e,f,g,h); g_wide = o; vbfix(c); vbfix(e); vbfix(g); return r; }
int DoDragDropRedSymbol(int a, const char *b, const char *c, double d, const char *e, double f, int g);
EXPORT int DoDragDropRedSymbolW(int a, const char *b, const char *c, double d, const char *e, double f, int g) { int o = g_wide; g_wide = 1; int r = DoDragDropRedSymbol(a,b,c,d,e,f,g); g_wide = o; vbfix(b); vbfix(c); vbfix(e); return r; }
int DrawDwgFile(int a, const char *b);
EXPORT int DrawDwgFileW(int a, const char *b) { int o = g_wide; g_wide = 1; int r = DrawDwgFile(a,b); g_wide = o; vbfix(b); return r; }
int DrawThisTempFile(int a, const char *b);
EXPORT int DrawThisTempFileW(int a, const char *b) { int o = g_wide; g_wide = 1; int r = DrawThisTempFile(a,b); g_wide = o; vbfix(b); return r; }
int EmbeddedOverlookSetReticleStyle(int a, const char *b, const char *c);
EXPORT int EmbeddedOverlookSetReticleStyleW(int a, const char *b, const char *c) { int o = g_wide; g_wide = 1; int r = EmbeddedOverlookSetReticleStyle(a,b,c); g_wide = o; vbfix(b); vbfix(c); return r; }
int ExportFile(int a, const char *b, const char *c);
EXPORT int ExportFileW(int a, const char *b, const char *c) { int o = g_wide; g_wide = 1; int r = ExportFile(a,b,c); g_wide = o; vbfix(b); vbfix(c); return r; }
int FLLogin(void *a, void *b, int c);
EXPORT int FLLoginW(void *a, void *b, int c) { int o = g_wide; g_wide = 1; int r = FLLogin(a,b,c); g_wide = o; return r; }
int FLSetCursor(int a, int b, const char *c);
EXPORT int FLSetCursorW(int a, int b, const char *c) { int o = g_wide; g_wide = 1; int r = FLSetCursor(a,b,c); g_wide = o; vbfix(c); return r; }
int FindFirstTagTypeAndName(int a, void *b, void *c, void *d);
EXPORT int FindFirstTagTypeAndNameW(int a, void *b, void *c, void *d) { int o = g_wide; g_wide = 1; int r = FindFirstTagTypeAndName(a,b,c,d); g_wide = o; return r; }
int FindNextTagTypeAndName(int a, void *b, void *c, void *d);
EXPORT int FindNextTagTypeAndNameW(int a, void *b, void *c, void *d) { int o = g_wide; g_wide = 1; int r = FindNextTagTypeAndName(a,b,c,d); g_wide = o; return r; }
int FlashRedEntByTag(int a, const char *b, int c, int d, int e);
EXPORT int FlashRedEntByTagW(int a, const char *b, int c, int d, int e) { int o = g_wide; g_wide = 1; int r = FlashRedEntByTag(a,b,c,d,e); g_wide = o; vbfix(b); return r; }
int GetColorInfo(int a, void *b, void *c);
EXPORT int GetColorInfoW(int a, void *b, void *c) { int o = g_wide; g_wide = 1; int r = GetColorInfo(a,b,c); g_wide = o; return r; }
int GetColorPaletteIndex(intptr_t a, int b, int c, int *d, void *e, void *f);
EXPORT int GetColorPaletteIndexW(intptr_t a, int b, int c, int *d, void *e, void *f) { int o = g_wide; g_wide = 1; int r = GetColorPaletteIndex(a,b,c,d,e,f); g_wide = o; return r; }
int GetCurrentLayoutName(int a, void *b);
EXPORT int GetCurrentLayoutNameW(int a, void *b) { int o = g_wide; g_wide = 1; int r = GetCurrentLayoutName(a,b); g_wide = o; return r; }
int GetDwgName(int a, void *b);
EXPORT int GetDwgNameW(int a, void *b) { int o = g_wide; g_wide = 1; int r = GetDwgName(a,b); g_wide = o; return r; }
intptr_t GetDwgThumbNail(const char *a, const char *b);
EXPORT intptr_t GetDwgThumbNailW(const char *a, const char *b) { int o = g_wide; g_wide = 1; intptr_t r = GetDwgThumbNail(a,b); g_wide = o; vbfix(a); vbfix(b); return r; }
int GetEntityInfoByTag(int a, const char *b, void *c);
EXPORT int GetEntityInfoByTagW(int a, const char *b, void *c) { int o = g_wide; g_wide = 1; int r = GetEntityInfoByTag(a,b,c); g_wide = o; vbfix(b); return r; }
int GetFLConfig(int a, int b, int *c, void *d);
EXPORT int GetFLConfigW(int a, int b, int *c, void *d) { int o = g_wide; g_wide = 1; int r = GetFLConfig(a,b,c,d); g_wide = o; return r; }
int GetFirstBlockInsert(int a, void *b);
EXPORT int GetFirstBlockInsertW(int a, void *b) { int o = g_wide; g_wide = 1; int r = GetFirstBlockInsert(a,b); g_wide = o; return r; }
int GetNextBlockInsert(int a, void *b);
EXPORT int GetNextBlockInsertW(int a, void *b) { int o = g_wide; g_wide = 1; int r = GetNextBlockInsert(a,b); g_wide = o; return r; }
int GetFirstDroppedFile(int a, void *b);
EXPORT int GetFirstDroppedFileW(int a, void *b) { int o = g_wide; g_wide = 1; int r = GetFirstDroppedFile(a,b); g_wide = o; return r; }
int GetNextDroppedFile(int a, void *b);
EXPORT int GetNextDroppedFileW(int a, void *b) { int o = g_wide; g_wide = 1; int r = GetNextDroppedFile(a,b); g_wide = o; return r; }
int GetFirstEntity(int a, const char *b, const char *c);
EXPORT int GetFirstEntityW(int a, const char *b, const char *c) { int o = g_wide; g_wide = 1; int r = GetFirstEntity(a,b,c); g_wide = o; vbfix(b); vbfix(c); return r; }
int GetFirstEntityData(int a, void *b, void *c);
EXPORT int GetFirstEntityDataW(int a, void *b, void *c) { int o = g_wide; g_wide = 1; int r = GetFirstEntityData(a,b,c); g_wide = o; return r; }
int GetNextEntityData(int a, void *b, void *c);
EXPORT int GetNextEntityDataW(int a, void *b, void *c) { int o = g_wide; g_wide = 1; int r = GetNextEntityData(a,b,c); g_wide = o; return r; }
int GetFirstLayerConfigName(int a, void *b);
EXPORT int GetFirstLayerConfigNameW(int a, void *b) { int o = g_wide; g_wide = 1; int r = GetFirstLayerConfigName(a,b); g_wide = o; return r; }
int GetNextLayerConfigName(int a, void *b);
EXPORT int GetNextLayerConfigNameW(int a, void *b) { int o = g_wide; g_wide = 1; int r = GetNextLayerConfigName(a,b); g_wide = o; return r; }
int GetFirstLayerName(int a, void *b);
EXPORT int GetFirstLayerNameW(int a, void *b) { int o = g_wide; g_wide = 1; int r = GetFirstLayerName(a,b); g_wide = o; return r; }
int GetNextLayerName(int a, void *b);
EXPORT int GetNextLayerNameW(int a, void *b) { int o = g_wide; g_wide = 1; int r = GetNextLayerName(a,b); g_wide = o; return r; }
int GetFirstLayoutName(int a, void *b);
EXPORT int GetFirstLayoutNameW(int a, void *b) { int o = g_wide; g_wide = 1; int r = GetFirstLayoutName(a,b); g_wide = o; return r; }
int GetNextLayoutName(int a, void *b);
EXPORT int GetNextLayoutNameW(int a, void *b) { int o = g_wide; g_wide = 1; int r = GetNextLayoutName(a,b); g_wide = o; return r; }
int GetFirstLinkSymbolName(int a, void *b);
EXPORT int GetFirstLinkSymbolNameW(int a, void *b) { int o = g_wide; g_wide = 1; int r = GetFirstLinkSymbolName(a,b); g_wide = o; return r; }
int GetNextLinkSymbolName(int a, void *b);
EXPORT int GetNextLinkSymbolNameW(int a, void *b) { int o = g_wide; g_wide = 1; int r = GetNextLinkSymbolName(a,b); g_wide = o; return r; }
int GetFirstRasterReference(int a, const char *b, void *c);
EXPORT int GetFirstRasterReferenceW(int a, const char *b, void *c) { int o = g_wide; g_wide = 1; int r = GetFirstRasterReference(a,b,c); g_wide = o; vbfix(b); return r; }
int GetNextRasterReference(int a, void *b);
EXPORT int GetNextRasterReferenceW(int a, void *b) { int o = g_wide; g_wide = 1; int r = GetNextRasterReference(a,b); g_wide = o; return r; }
int GetFirstRedFontStyleName(int a, void *b);
EXPORT int GetFirstRedFontStyleNameW(int a, void *b) { int o = g_wide; g_wide = 1; int r = GetFirstRedFontStyleName(a,b); g_wide = o; return r; }
int GetNextRedFontStyleName(int a, void *b);
EXPORT int GetNextRedFontStyleNameW(int a, void *b) { int o = g_wide; g_wide = 1; int r = GetNextRedFontStyleName(a,b); g_wide = o; return r; }
int GetFirstRedLayerName(int a, void *b);
EXPORT int GetFirstRedLayerNameW(int a, void *b) { int o = g_wide; g_wide = 1; int r = GetFirstRedLayerName(a,b); g_wide = o; return r; }
int GetNextRedLayerName(int a, void *b);
EXPORT int GetNextRedLayerNameW(int a, void *b) { int o = g_wide; g_wide = 1; int r = GetNextRedLayerName(a,b); g_wide = o; return r; }
int GetFirstRedLineStyleName(int a, void *b);
EXPORT int GetFirstRedLineStyleNameW(int a, void *b) { int o = g_wide; g_wide = 1; int r = GetFirstRedLineStyleName(a,b); g_wide = o; return r; }
int GetNextRedLineStyleName(int a, void *b);
EXPORT int GetNextRedLineStyleNameW(int a, void *b) { int o = g_wide; g_wide = 1; int r = GetNextRedLineStyleName(a,b); g_wide = o; return r; }
int GetFirstRedSymbolName(int a, void *b);
EXPORT int GetFirstRedSymbolNameW(int a, void *b) { int o = g_wide; g_wide = 1; int r = GetFirstRedSymbolName(a,b); g_wide = o; return r; }
int GetNextRedSymbolName(int a, void *b);
EXPORT int GetNextRedSymbolNameW(int a, void *b) { int o = g_wide; g_wide = 1; int r = GetNextRedSymbolName(a,b); g_wide = o; return r; }
int GetFirstRedlineGroup(int a, void *b);
EXPORT int GetFirstRedlineGroupW(int a, void *b) { int o = g_wide; g_wide = 1; int r = GetFirstRedlineGroup(a,b); g_wide = o; return r; }
int GetNextRedlineGroup(int a, void *b);
EXPORT int GetNextRedlineGroupW(int a, void *b) { int o = g_wide; g_wide = 1; int r = GetNextRedlineGroup(a,b); g_wide = o; return r; }
int GetFirstRedlineReference(int a, const char *b, void *c);
EXPORT int GetFirstRedlineReferenceW(int a, const char *b, void *c) { int o = g_wide; g_wide = 1; int r = GetFirstRedlineReference(a,b,c); g_wide = o; vbfix(b); return r; }
int GetNextRedlineReference(int a, void *b);
EXPORT int GetNextRedlineReferenceW(int a, void *b) { int o = g_wide; g_wide = 1; int r = GetNextRedlineReference(a,b); g_wide = o; return r; }
int GetFirstSelEntity(int a, void *b, int c);
EXPORT int GetFirstSelEntityW(int a, void *b, int c) { int o = g_wide; g_wide = 1; int r = GetFirstSelEntity(a,b,c); g_wide = o; return r; }
int GetNextSelEntity(int a, void *b, int c);
EXPORT int GetNextSelEntityW(int a, void *b, int c) { int o = g_wide; g_wide = 1; int r = GetNextSelEntity(a,b,c); g_wide = o; return r; }
int GetFirstViewName(int a, void *b);
EXPORT int GetFirstViewNameW(int a, void *b) { int o = g_wide; g_wide = 1; int r = GetFirstViewName(a,b); g_wide = o; return r; }
int GetNextViewName(int a, void *b);
EXPORT int GetNextViewNameW(int a, void *b) { int o = g_wide; g_wide = 1; int r = GetNextViewName(a,b); g_wide = o; return r; }
int GetFirstXrefBlock(int a, const char *b, void *c);
EXPORT int GetFirstXrefBlockW(int a, const char *b, void *c) { int o = g_wide; g_wide = 1; int r = GetFirstXrefBlock(a,b,c); g_wide = o; vbfix(b); return r; }
int GetNextXrefBlock(int a, void *b);
EXPORT int GetNextXrefBlockW(int a, void *b) { int o = g_wide; g_wide = 1; int r = GetNextXrefBlock(a,b); g_wide = o; return r; }
int GetGalriNexINIEntry(const char *a, void *b, const char *c, const char *d, const char *e, int f);
EXPORT int GetGalriNexINIEntryW(const char *a, void *b, const char *c, const char *d, const char *e, int f) { int o = g_wide; g_wide = 1; int r = GetGalriNexINIEntry(a,b,c,d,e,f); g_wide = o; vbfix(a); vbfix(c); vbfix(d); vbfix(e); return r; }
int GetLayerAttributes(int a, const char *b, int c);
EXPORT int GetLayerAttributesW(int a, const char *b, int c) { int o = g_wide; g_wide = 1; int r = GetLayerAttributes(a,b,c); g_wide = o; vbfix(b); return r; }
int GetLinkData(int a, int b, int c, void *d);
EXPORT int GetLinkDataW(int a, int b, int c, void *d) { int o = g_wide; g_wide = 1; int r = GetLinkData(a,b,c,d); g_wide = o; return r; }
int GetLinkString(int a, void *b);
EXPORT int GetLinkStringW(int a, void *b) { int o = g_wide; g_wide = 1; int r = GetLinkString(a,b); g_wide = o; return r; }
int GetLinkSymbolBitmap(int a, const char *b, int c, int d, const char *e, const char *f, intptr_t *g);
EXPORT int GetLinkSymbolBitmapW(int a, const char *b, int c, int d, const char *e, const char *f, intptr_t *g) { int o = g_wide; g_wide = 1; int r = GetLinkSymbolBitmap(a,b,c,d,e,f,g); g_wide = o; vbfix(b); vbfix(e); vbfix(f); return r; }
int GetNamedViewInfoByTag(int a, const char *b, const char *c, void *d);
EXPORT int GetNamedViewInfoByTagW(int a, const char *b, const char *c, void *d) { int o = g_wide; g_wide = 1; int r = GetNamedViewInfoByTag(a,b,c,d); g_wide = o; vbfix(b); vbfix(c); return r; }
int GetRedEntityProperties(int a, const char *b, int c, void *d);
EXPORT int GetRedEntityPropertiesW(int a, const char *b, int c, void *d) { int o = g_wide; g_wide = 1; int r = GetRedEntityProperties(a,b,c,d); g_wide = o; vbfix(b); return r; }
int GetRedLayerSettings(int a, const char *b, int c, void *d);
EXPORT int GetRedLayerSettingsW(int a, const char *b, int c, void *d) { int o = g_wide; g_wide = 1; int r = GetRedLayerSettings(a,b,c,d); g_wide = o; vbfix(b); return r; }
int GetRedSymbolBitmap(int a, const char *b, int c, int d, const char *e, const char *f, intptr_t *g);
EXPORT int GetRedSymbolBitmapW(int a, const char *b, int c, int d, const char *e, const char *f, intptr_t *g) { int o = g_wide; g_wide = 1; int r = GetRedSymbolBitmap(a,b,c,d,e,f,g); g_wide = o; vbfix(b); vbfix(e); vbfix(f); return r; }
int GetRedSymbolSize(int a, const char *b, const char *c, double *d, double *e);
EXPORT int GetRedSymbolSizeW(int a, const char *b, const char *c, double *d, double *e) { int o = g_wide; g_wide = 1; int r = GetRedSymbolSize(a,b,c,d,e); g_wide = o; vbfix(b); vbfix(c); return r; }
int GetRedlineFileStatus(int a, const char *b, int c, void *d);
EXPORT int GetRedlineFileStatusW(int a, const char *b, int c, void *d) { int o = g_wide; g_wide = 1; int r = GetRedlineFileStatus(a,b,c,d); g_wide = o; vbfix(b); return r; }
int GetRedlineGroupProperties(int a, const char *b, int c, void *d);
EXPORT int GetRedlineGroupPropertiesW(int a, const char *b, int c, void *d) { int o = g_wide; g_wide = 1; int r = GetRedlineGroupProperties(a,b,c,d); g_wide = o; vbfix(b); return r; }
int GetRedlinePath(int a, void *b);
EXPORT int GetRedlinePathW(int a, void *b) { int o = g_wide; g_wide = 1; int r = GetRedlinePath(a,b); g_wide = o; return r; }
int GetUser(void *a, void *b);
EXPORT int GetUserW(void *a, void *b) { int o = g_wide; g_wide = 1; int r = GetUser(a,b); g_wide = o; return r; }
int IdentifyFileType(const char *a);
EXPORT int IdentifyFileTypeW(const char *a) { int o = g_wide; g_wide = 1; int r = IdentifyFileType(a); g_wide = o; vbfix(a); return r; }
int InsertRedSymbol(int a, const char *b, const char *c, double d, const char *e, double f, int g);
EXPORT int InsertRedSymbolW(int a, const char *b, const char *c, double d, const char *e, double f, int g) { int o = g_wide; g_wide = 1; int r = InsertRedSymbol(a,b,c,d,e,f,g); g_wide = o; vbfix(b); vbfix(c); vbfix(e); return r; }
int LinkHistoryGetFirst(int a, void *b, int c);
EXPORT int LinkHistoryGetFirstW(int a, void *b, int c) { int o = g_wide; g_wide = 1; int r = LinkHistoryGetFirst(a,b,c); g_wide = o; return r; }
int LinkHistoryGetNext(int a, void *b, int c);
EXPORT int LinkHistoryGetNextW(int a, void *b, int c) { int o = g_wide; g_wide = 1; int r = LinkHistoryGetNext(a,b,c); g_wide = o; return r; }
int MakeLink(int a, const char *b, const char *c, double d, int e, int f, int g);
EXPORT int MakeLinkW(int a, const char *b, const char *c, double d, int e, int f, int g) { int o = g_wide; g_wide = 1; int r = MakeLink(a,b,c,d,e,f,g); g_wide = o; vbfix(b); vbfix(c); return r; }
int PrintFile(int a, const char *b, int c);
EXPORT int PrintFileW(int a, const char *b, int c) { int o = g_wide; g_wide = 1; int r = PrintFile(a,b,c); g_wide = o; vbfix(b); return r; }
int RemoveRedlineReference(int a, const char *b, int c);
EXPORT int RemoveRedlineReferenceW(int a, const char *b, int c) { int o = g_wide; g_wide = 1; int r = RemoveRedlineReference(a,b,c); g_wide = o; vbfix(b); return r; }
int RenameLinkSymbolInFile(int a, const char *b, const char *c);
EXPORT int RenameLinkSymbolInFileW(int a, const char *b, const char *c) { int o = g_wide; g_wide = 1; int r = RenameLinkSymbolInFile(a,b,c); g_wide = o; vbfix(b); vbfix(c); return r; }
int RenameRedSymbolInFile(int a, const char *b, const char *c);
EXPORT int RenameRedSymbolInFileW(int a, const char *b, const char *c) { int o = g_wide; g_wide = 1; int r = RenameRedSymbolInFile(a,b,c); g_wide = o; vbfix(b); vbfix(c); return r; }
int SaveCurrentLayerConfig(int a, const char *b);
EXPORT int SaveCurrentLayerConfigW(int a, const char *b) { int o = g_wide; g_wide = 1; int r = SaveCurrentLayerConfig(a,b); g_wide = o; vbfix(b); return r; }
int SelectRedlineEntitiesByTag(int a, const char *b, int c);
EXPORT int SelectRedlineEntitiesByTagW(int a, const char *b, int c) { int o = g_wide; g_wide = 1; int r = SelectRedlineEntitiesByTag(a,b,c); g_wide = o; vbfix(b); return r; }
int SetActiveLayout(int a, const char *b, int c);
EXPORT int SetActiveLayoutW(int a, const char *b, int c) { int o = g_wide; g_wide = 1; int r = SetActiveLayout(a,b,c); g_wide = o; vbfix(b); return r; }
int SetFLConfig(int a, int b, int c, const char *d);
EXPORT int SetFLConfigW(int a, int b, int c, const char *d) { int o = g_wide; g_wide = 1; int r = SetFLConfig(a,b,c,d); g_wide = o; vbfix(d); return r; }
int SetLayerAttributes(int a, const char *b, int c, int d);
EXPORT int SetLayerAttributesW(int a, const char *b, int c, int d) { int o = g_wide; g_wide = 1; int r = SetLayerAttributes(a,b,c,d); g_wide = o; vbfix(b); return r; }
int SetLinkData(int a, int b, int c, const char *d);
EXPORT int SetLinkDataW(int a, int b, int c, const char *d) { int o = g_wide; g_wide = 1; int r = SetLinkData(a,b,c,d); g_wide = o; vbfix(d); return r; }
int SetRedEntityProperties(int a, const char *b, int c, const char *d, int e);
EXPORT int SetRedEntityPropertiesW(int a, const char *b, int c, const char *d, int e) { int o = g_wide; g_wide = 1; int r = SetRedEntityProperties(a,b,c,d,e); g_wide = o; vbfix(b); vbfix(d); return r; }
int SetRedLayerSettings(int a, const char *b, int c, const char *d);
EXPORT int SetRedLayerSettingsW(int a, const char *b, int c, const char *d) { int o = g_wide; g_wide = 1; int r = SetRedLayerSettings(a,b,c,d); g_wide = o; vbfix(b); vbfix(d); return r; }
int SetRedlineFileStatus(int a, const char *b, int c, int d, const char *e);
EXPORT int SetRedlineFileStatusW(int a, const char *b, int c, int d, const char *e) { int o = g_wide; g_wide = 1; int r = SetRedlineFileStatus(a,b,c,d,e); g_wide = o; vbfix(b); vbfix(e); return r; }
int SetRedlineGroupProperties(int a, const char *b, int c, const char *d, int e);
EXPORT int SetRedlineGroupPropertiesW(int a, const char *b, int c, const char *d, int e) { int o = g_wide; g_wide = 1; int r = SetRedlineGroupProperties(a,b,c,d,e); g_wide = o; vbfix(b); vbfix(d); return r; }
int ViewStoredView(int a, const char *b);
EXPORT int ViewStoredViewW(int a, const char *b) { int o = g_wide; g_wide = 1; int r = ViewStoredView(a,b); g_wide = o; vbfix(b); return r; }
int WriteProblemReport(int a, const char *b, const char *c, const char *d);
EXPORT int WriteProblemReportW(int a, const char *b, const char *c, const char *d) { int o = g_wide; g_wide = 1; int r = WriteProblemReport(a,b,c,d); g_wide = o; vbfix(b); vbfix(c); vbfix(d); return r; }
int ZoomToRect(int a, double b, double c, double d, double e);
EXPORT int ZoomToRectW(int a, double b, double c, double d, double e) { int o = g_wide; g_wide = 1; int r = ZoomToRect(a,b,c,d,e); g_wide = o; return r; }
