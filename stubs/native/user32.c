/* Stand-in for the three user32 calls the program declares, for builds that are not Windows.
 * Built as libuser32.so beside the exe. No keyboard or window system is asked: no key is down,
 * there is no foreground window, and a beep does nothing and succeeds. */
short GetAsyncKeyState(int key) { return 0; }
void *GetForegroundWindow(void) { return 0; }
int MessageBeep(unsigned type) { return 1; }
