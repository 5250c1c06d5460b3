/* Stand-in for the MonoScan-2000 driver DLL (MonoScandrv.dll), which these machines lack. Mono
 * loads it as libMonoScandrv.so from the program's folder. It holds the one function the program
 * calls, on File > Exit while connected. The program talks to the device over its own serial
 * port, which it closes itself, so there is nothing here to close. */
short MONO_CloseConnection(int PortHandle)
{
    (void)PortHandle;
    return 0; /* success */
}
