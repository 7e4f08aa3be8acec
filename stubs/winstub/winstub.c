/* Stand-in for user32.dll's ShowWindow and kernel32.dll's GetConsoleWindow, which exist only on
   Windows. There is no console window here: GetConsoleWindow finds none, and ShowWindow hides
   nothing. Built beside Vm-backup(Antena).exe and mapped by its .config. */
void *GetConsoleWindow(void) { return 0; }
int ShowWindow(void *hWnd, int nCmdShow) { return 0; }
