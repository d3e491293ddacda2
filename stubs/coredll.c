/* Stand-in for coredll, the Windows CE system library of the Pocket PC. This machine is no
   Pocket PC: PlaySound plays nothing and reports success, and SystemParametersInfo answers no
   query, as the real one does for a query it does not know. */
int PlaySound(const void *sound, void *module, int flags) { return 1; }

int SystemParametersInfo(int action, int param, void *value, int winIni) { return 0; }
