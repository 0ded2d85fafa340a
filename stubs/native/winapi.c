/* Stand-in for the Windows libraries that ConvertidorXML declares: kernel32 (GetUserDefaultLCID,
 * GetLocaleInfoA) and shell32 (ShellExecuteA). The dllmap entries of the program's App.config
 * point those names at this library, which the build compiles with gcc beside the program.
 * Locale values are the real ones of the machine's locale (LC_ALL, LC_NUMERIC or LANG). */
#include <locale.h>
#include <spawn.h>
#include <stdio.h>
#include <string.h>
#include <sys/types.h>
#include <unistd.h>

#define LOCALE_USER_DEFAULT 0x400
#define LOCALE_SDECIMAL 0x0E
#define SE_ERR_FNF 2

extern char **environ;

/* The locale is always the process's own, so its user-default identifier stands for it. */
int GetUserDefaultLCID(void)
{
    return LOCALE_USER_DEFAULT;
}

/* As the Windows call: with size 0 it returns the length needed, null included; otherwise it
 * fills data and returns the length written. Only the decimal separator is served; any other
 * setting returns 0, the answer for an unsupported one. */
int GetLocaleInfoA(int locale, int lctype, char *data, int size)
{
    const char *valor;
    int largo;

    (void)locale;
    if (lctype != LOCALE_SDECIMAL)
        return 0;
    setlocale(LC_NUMERIC, "");
    valor = localeconv()->decimal_point;
    largo = (int)strlen(valor) + 1;
    if (size == 0)
        return largo;
    if (size < largo)
        return 0;
    memcpy(data, valor, (size_t)largo);
    return largo;
}

/* Hands the file to the desktop's opener (xdg-open) or, when there is none, reports it on
 * standard error. Windows paths with backslashes are read with slashes. A missing file gives
 * SE_ERR_FNF, as on Windows; any result above 32 means success. */
int ShellExecuteA(int hwnd, const char *operacion, const char *archivo, const char *parametros,
                  const char *directorio, int mostrar)
{
    char ruta[4096];
    char *argv[] = { "xdg-open", ruta, NULL };
    pid_t pid;
    size_t i;

    (void)hwnd; (void)parametros; (void)mostrar;
    if (archivo == NULL || archivo[0] == '\0')
        return SE_ERR_FNF;
    if (archivo[0] != '/' && archivo[0] != '\\' && directorio != NULL && directorio[0] != '\0')
        snprintf(ruta, sizeof ruta, "%s/%s", directorio, archivo);
    else
        snprintf(ruta, sizeof ruta, "%s", archivo);
    for (i = 0; ruta[i] != '\0'; i++)
        if (ruta[i] == '\\')
            ruta[i] = '/';
    fprintf(stderr, "ShellExecute %s: %s\n", operacion ? operacion : "open", ruta);
    if (access(ruta, F_OK) != 0)
        return SE_ERR_FNF;
    if (posix_spawnp(&pid, "xdg-open", NULL, NULL, argv, environ) != 0)
        fprintf(stderr, "ShellExecute: no hay un programa para abrir %s\n", ruta);
    return 42;
}
