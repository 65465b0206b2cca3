/* Stand-in for the desktop's shell execute under Mono 6.8. Mono opens a document that
 * Process.Start is given by running xdg-open only after trying to run the document itself, and
 * its fallback to xdg-open never runs (the runtime gives up once the file is not executable).
 * Preloaded (LD_PRELOAD), this lets the try go ahead for a document and hands it to xdg-open
 * from PATH, as a desktop would open it. Other files and programs are left alone. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <string.h>
#include <strings.h>
#include <sys/stat.h>
#include <unistd.h>

static int is_document(const char *path)
{
	static const char *types[] = { ".pdf", ".doc", ".dot", ".rtf", ".docx", NULL };
	const char *dot = strrchr(path, '.');
	struct stat st;
	if (dot == NULL || stat(path, &st) != 0 || !S_ISREG(st.st_mode) || (st.st_mode & 0111))
		return 0;
	for (int i = 0; types[i]; i++)
		if (strcasecmp(dot, types[i]) == 0)
			return 1;
	return 0;
}

int access(const char *path, int mode)
{
	int (*real)(const char *, int) = dlsym(RTLD_NEXT, "access");
	if ((mode & X_OK) && is_document(path))
		mode &= ~X_OK;
	return real(path, mode);
}

int execve(const char *path, char *const argv[], char *const envp[])
{
	int (*real)(const char *, char *const[], char *const[]) = dlsym(RTLD_NEXT, "execve");
	if (is_document(path)) {
		char *const open[] = { "xdg-open", (char *)path, NULL };
		return execvpe("xdg-open", open, envp);
	}
	return real(path, argv, envp);
}
