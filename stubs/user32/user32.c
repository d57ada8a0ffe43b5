/* Stand-in for the three user32 entries that PatchPrefs1 declares, for machines without Windows:
   it moves no window. IsIconic answers "not minimised", OpenIcon and SetForegroundWindow answer
   "done", and each call writes one line to stderr so that a run shows it was reached. */
#include <stdio.h>

int IsIconic(void *hwnd) { fprintf(stderr, "user32 stand-in: IsIconic(%p) = 0\n", hwnd); return 0; }
int OpenIcon(void *hwnd) { fprintf(stderr, "user32 stand-in: OpenIcon(%p) = 1\n", hwnd); return 1; }
int SetForegroundWindow(void *hwnd) { fprintf(stderr, "user32 stand-in: SetForegroundWindow(%p) = 1\n", hwnd); return 1; }
