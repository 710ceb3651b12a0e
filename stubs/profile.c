/* placeholder: helper writes the INI stand-in */
int GetPrivateProfileIntW(void){return 0;}
