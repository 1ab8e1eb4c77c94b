/* Stand-in for the native Windows CE calls that pTasks makes (SHInitExtraControls in aygshell.dll,
   CreateWindowEx in coredll.dll). There is no Windows CE shell here: each call does nothing and
   returns 0. The build places it in the output folder as libaygshell.so and libcoredll.so, the names
   under which Mono looks for those DLLs. */
int SHInitExtraControls(void)
{
    return 0;
}

void *CreateWindowEx(unsigned ex_style, const char *class_name, const char *window_name, unsigned style,
                     int x, int y, int width, int height, void *parent, void *menu, void *instance, void *param)
{
    return 0;
}
