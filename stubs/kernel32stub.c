/* Stand-in for kernel32's SetThreadExecutionState (declared in 002_Server/src/frmMain.vb),
 * a Windows call that keeps the PC awake and is not had here. Nothing is kept awake: it
 * records the state and returns the previous one. A call without ES_CONTINUOUS is a one-time
 * request and leaves the recorded state as it is. */

#define ES_CONTINUOUS 0x80000000u

static unsigned int state;

unsigned int SetThreadExecutionState(unsigned int flags)
{
    unsigned int previous = state;
    if (flags & ES_CONTINUOUS)
        state = flags;
    return previous;
}
