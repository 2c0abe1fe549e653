/* Stand-in for the INI calls of Windows' kernel32.dll, which Linux lacks: GetPrivateProfileString
 * and WritePrivateProfileString, as Ini.IniFile calls them through DllImport("kernel32").
 * Mono finds this file as libkernel32.so on LD_LIBRARY_PATH. Section and key names match without
 * regard to case, a backslash in a path is a folder separator, and lines are written as Windows
 * writes them, ending in CR LF. */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

struct found {
	long section_end; /* where a new key of the section goes; -1 when the section is missing */
	long value;       /* start of the key's value; -1 when the key is missing */
	long value_end;
};

static char *unix_path(const char *path)
{
	char *copy = strdup(path), *c;
	for (c = copy; *c; c++)
		if (*c == '\\')
			*c = '/';
	return copy;
}

static char *load(const char *path, long *len)
{
	FILE *f = fopen(path, "rb");
	char *text;
	*len = 0;
	if (!f)
		return calloc(1, 1);
	fseek(f, 0, SEEK_END);
	*len = ftell(f);
	rewind(f);
	text = calloc(*len + 1, 1);
	*len = (long)fread(text, 1, *len, f);
	fclose(f);
	return text;
}

static int same(const char *s, long n, const char *name)
{
	while (n > 0 && isspace((unsigned char)*s))
		s++, n--;
	while (n > 0 && isspace((unsigned char)s[n - 1]))
		n--;
	return (long)strlen(name) == n && strncasecmp(s, name, n) == 0;
}

static struct found find(const char *text, long len, const char *section, const char *key)
{
	struct found at = { -1, -1, -1 };
	int inside = 0;
	long start, end, next, b;
	for (start = 0; start < len; start = next) {
		const char *eq, *line = text + start;
		for (end = start; end < len && text[end] != '\n'; end++)
			;
		next = end < len ? end + 1 : end;
		if (end > start && text[end - 1] == '\r')
			end--;
		for (b = start; b < end && isspace((unsigned char)text[b]); b++)
			;
		if (b < end && text[b] == '[') {
			const char *close = memchr(text + b, ']', end - b);
			inside = close && same(text + b + 1, close - text - b - 1, section);
			if (inside)
				at.section_end = next;
			continue;
		}
		if (!inside)
			continue;
		if (b < end)
			at.section_end = next;
		eq = memchr(line, '=', end - start);
		if (eq && at.value < 0 && same(line, eq - line, key)) {
			at.value = eq + 1 - text;
			at.value_end = end;
		}
	}
	return at;
}

int GetPrivateProfileString(const char *section, const char *key, const char *def, char *value, int size, const char *file)
{
	char *path = unix_path(file);
	long len, n;
	char *text = load(path, &len);
	struct found at = find(text, len, section, key);
	const char *from = def ? def : "";
	if (at.value >= 0) {
		from = text + at.value;
		n = at.value_end - at.value;
		while (n > 0 && isspace((unsigned char)*from))
			from++, n--;
		while (n > 0 && isspace((unsigned char)from[n - 1]))
			n--;
	} else {
		n = strlen(from);
	}
	if (size <= 0)
		n = 0;
	else {
		if (n > size - 1)
			n = size - 1;
		memcpy(value, from, n);
		value[n] = '\0';
	}
	free(text);
	free(path);
	return (int)n;
}

int WritePrivateProfileString(const char *section, const char *key, const char *value, const char *file)
{
	char *path = unix_path(file);
	long len;
	char *text = load(path, &len);
	struct found at = find(text, len, section, key);
	FILE *f = fopen(path, "wb");
	if (f) {
		if (at.value >= 0) {
			fwrite(text, 1, at.value, f);
			fputs(value, f);
			fwrite(text + at.value_end, 1, len - at.value_end, f);
		} else {
			long split = at.section_end >= 0 ? at.section_end : len;
			fwrite(text, 1, split, f);
			if (split > 0 && text[split - 1] != '\n')
				fputs("\r\n", f);
			if (at.section_end < 0)
				fprintf(f, "[%s]\r\n", section);
			fprintf(f, "%s=%s\r\n", key, value);
			fwrite(text + split, 1, len - split, f);
		}
		fclose(f);
	}
	free(text);
	free(path);
	return f != NULL;
}
