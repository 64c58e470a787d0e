/*
 * Stand-in for the Windows kernel32.dll calls that ABridge's command line makes
 * (modCommandMode: AttachConsole, FreeConsole), so that it runs under Mono on Linux.
 * Not part of the program: the program never copies it into its output; the README's
 * start commands put this folder on LD_LIBRARY_PATH.
 *
 * A Linux process already writes to the terminal or file that its parent gave it, as a
 * Windows console process is already attached to its console, so AttachConsole answers
 * as Windows answers such a process: FALSE.
 */

int AttachConsole(int process_id)
{
    (void)process_id;
    return 0;
}

int FreeConsole(void)
{
    return 1;
}
