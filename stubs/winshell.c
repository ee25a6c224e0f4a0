/* Stand-in for the Windows DLLs that Natives.vb declares (uxtheme.dll, user32.dll, shell32.dll),
 * which this machine can't have. Built as libuxtheme.so, libuser32.so and libshell32.so, where Mono
 * looks for those DLLs. Each entry answers as Windows does when there is nothing to do: the theme
 * and the message succeed and change nothing, no icon is extracted or found, and freeing one
 * succeeds. */
#include <stdint.h>

int SetWindowTheme(void *hwnd, const void *subAppName, const void *subIdList) { return 0; }

intptr_t SendMessage(void *hwnd, uint32_t msg, intptr_t wParam, intptr_t lParam) { return 0; }

uint32_t ExtractIconEx(const void *file, int index, void **large, void **small, uint32_t count) { return 0; }

uintptr_t SHGetFileInfo(const void *path, uint32_t attributes, void *info, uint32_t size, uint32_t flags) { return 0; }

int DestroyIcon(void *icon) { return 1; }
