/* Stand-in for the Pocket PC's native Coredll and Commctrl, with only the functions that the
 * programs call. There is no device here: no sound, no keys, no native windows. The build puts it
 * beside the programs as libcoredll.so, libCoredll.so and libCommctrl.so, the names Mono looks up. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>
#include <sys/wait.h>

/* The user's language from LC_ALL, else LC_MESSAGES, else LANG: German 0x0407, any other 0x0409. */
int GetUserDefaultLangID(void)
{
    const char *names[] = { "LC_ALL", "LC_MESSAGES", "LANG" };
    for (int i = 0; i < 3; i++) {
        const char *value = getenv(names[i]);
        if (value && *value)
            return strncmp(value, "de", 2) == 0 ? 0x0407 : 0x0409;
    }
    return 0x0409;
}

static char *unix_path(const char *text)
{
    char *copy = strdup(text ? text : "");
    for (char *c = copy; *c; c++)
        if (*c == '\\')
            *c = '/';
    return copy;
}

/* The Declares are Ansi, so both strings arrive as 8-bit text. A program file that exists starts
 * without waiting (an .exe under mono) and gives non-zero; a missing one gives 0. */
int CreateProcessW(const char *application, const char *commandLine, int a, int b, int c, int d,
                   int e, int f, int g, int h)
{
    char *program = unix_path(application);
    const char *arguments = commandLine ? commandLine : "";
    if (access(program, F_OK) != 0) {
        fprintf(stderr, "CreateProcess: cannot start %s %s\n", program, arguments);
        free(program);
        return 0;
    }
    size_t length = strlen(program);
    int managed = length > 4 && strcasecmp(program + length - 4, ".exe") == 0;
    pid_t child = fork();
    if (child == 0) {
        /* The grandchild runs the program; the child ends at once, so nothing waits for it. */
        if (fork() == 0) {
            char *argv[4];
            int n = 0;
            if (managed)
                argv[n++] = "mono";
            argv[n++] = program;
            if (*arguments)
                argv[n++] = (char *)arguments;
            argv[n] = NULL;
            execvp(argv[0], argv);
            _exit(127);
        }
        _exit(0);
    }
    if (child > 0)
        waitpid(child, NULL, 0);
    free(program);
    return child > 0;
}

int PlaySound(const void *sound, void *module, int flags) { return 1; }

void keybd_event(unsigned char key, unsigned char scan, int flags, int extra) { }

/* No native windows: none is found and none has a text. */
void *FindWindowW(const void *className, const void *windowName) { return NULL; }

void *GetWindow(void *window, int command) { return NULL; }

int GetWindowTextW(void *window, void *text, int count) { return 0; }

int InitCommonControlsEx(void *init) { return 1; }
