/* Stand-in for the INI calls of Windows' kernel32, for Mono on Linux: [Section] and key=value
   lines, names matched in any case. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

/* Whether line starts with name, in any case, then c. */
static int named(const char *line, const char *name, char c)
{
	size_t n = strlen(name);
	return !strncasecmp(line, name, n) && line[n] == c;
}

/* In section s of file f, t replaces key k's line (all lines where k is NULL) or is added. */
static long rewrite(const char *f, const char *s, const char *k, const char *t)
{
	FILE *in = fopen(f, "r"), *out, *w;
	char line[4096], *buf = NULL;
	size_t len = 0;
	int here = 0, done = 0;
	out = open_memstream(&buf, &len);
	while (in && fgets(line, sizeof line, in)) {
		line[strcspn(line, "\r\n")] = 0;
		if (line[0] == '[') {
			if (here && !done)
				done = fprintf(out, "%s\n", t);
			here = named(line + 1, s, ']');
		} else if (here && (!k || named(line, k, '='))) {
			if (!done)
				done = fprintf(out, "%s\n", t);
			continue;
		}
		fprintf(out, "%s\n", line);
	}
	if (!done)
		fprintf(out, here ? "%s\n" : "[%2$s]\n%1$s\n", t, s);
	fclose(out);
	if (in)
		fclose(in);
	w = fopen(f, "w");
	if (w) {
		fwrite(buf, 1, len, w);
		fclose(w);
	}
	free(buf);
	return w != NULL;
}

int GetPrivateProfileStringA(const char *s, const char *k, const char *d, char *r, short n, const char *f)
{
	FILE *in = fopen(f, "r");
	char line[4096];
	int here = 0;
	while (in && fgets(line, sizeof line, in)) {
		line[strcspn(line, "\r\n")] = 0;
		if (line[0] == '[')
			here = named(line + 1, s, ']');
		else if (here && named(line, k, '=')) {
			d = line + strlen(k) + 1;
			break;
		}
	}
	snprintf(r, n, "%s", d);
	if (in)
		fclose(in);
	return strlen(r);
}

long WritePrivateProfileStringA(const char *s, const char *k, const char *v, const char *f)
{
	char t[4096];
	snprintf(t, sizeof t, "%s=%s", k, v);
	return rewrite(f, s, k, t);
}

/* Mono passes t only up to its first NUL. */
long WritePrivateProfileSectionA(const char *s, const char *t, const char *f)
{
	return rewrite(f, s, NULL, t);
}
