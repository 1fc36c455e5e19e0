/* Sustituto de user32.dll (la pantalla de Windows, un dispositivo): no es Windows. Sólo las dos
   funciones de pantalla que llama ControlResolucion: existen los ajustes actuales
   (ENUM_CURRENT_SETTINGS) y el cambio de modo siempre sale bien, sin tocar la pantalla. Se compila
   con gcc como libuser32.so junto a PluginAcadEvravel.dll. */

/* BOOL EnumDisplaySettings(LPCTSTR lpszDeviceName, DWORD iModeNum, DEVMODE *lpDevMode) */
int EnumDisplaySettings(const void *lpszDeviceName, unsigned int iModeNum, void *lpDevMode)
{
    return iModeNum == 0xFFFFFFFF;
}

/* LONG ChangeDisplaySettings(DEVMODE *lpDevMode, DWORD dwFlags): DISP_CHANGE_SUCCESSFUL */
int ChangeDisplaySettings(void *lpDevMode, unsigned int dwFlags)
{
    return 0;
}
