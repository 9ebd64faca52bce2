/* Stand-in for the Windows multimedia timer library winmm.dll, which does not exist off Windows.
   Mono finds it as libwinmm.so on LD_LIBRARY_PATH. The relay driver only asks for a finer timer
   resolution, which Linux already has, so both calls report success (0, no error). */

int timeBeginPeriod(int uPeriod) { (void)uPeriod; return 0; }

int timeEndPeriod(int uPeriod) { (void)uPeriod; return 0; }
