/* Stand-in for two Windows libraries, reached through the program's unchanged Declare/DllImport
 * lines by the <dllmap> entries in its .config:
 *  - kernel32 GetPrivateProfileStringA / WritePrivateProfileStringA: real INI files
 *    ([section] lines, key=value lines, ';' comments; names compare without case).
 *  - BookDecrypt.dll Decrypt: the real encoding is not to be had, so the source is plain text
 *    in a chaptered format of its own:
 *      a chapter starts at a line "REMEDY NAME <digit>" (chapters count from 1 in file order);
 *      paragraph 0 is that heading line; paragraphs 1, 2, ... are the runs of lines after it,
 *      ended by a blank line; its lines are trimmed and joined with nothing between.
 *    Decrypt(src, dest, chap, sect, para) writes paragraph para of chapter chap to dest (the
 *    whole chapter when para is -1, every chapter when chap is -1; CR LF between paragraphs)
 *    and returns 0 when the file, chapter or paragraph is not there. The format has no
 *    sections, so sect is not used. */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

#define CHAPTER_MARK "REMEDY NAME"

/* Reads the whole file; returns NULL when it cannot be read. */
static char *read_file(const char *path, long *len)
{
    FILE *f = fopen(path, "rb");
    char *buf;
    if (!f) return NULL;
    fseek(f, 0, SEEK_END);
    *len = ftell(f);
    rewind(f);
    buf = malloc(*len + 1);
    if (buf) buf[fread(buf, 1, *len, f)] = '\0';
    fclose(f);
    return buf;
}

/* Steps to the next line (CR LF or LF); returns its trimmed start, its end in *e. */
static char *next_line(char **pos, char **e)
{
    char *s = *pos, *nl;
    if (!*s) return NULL;
    nl = strchr(s, '\n');
    *pos = nl ? nl + 1 : s + strlen(s);
    *e = nl ? nl : *pos;
    while (*e > s && isspace((unsigned char)(*e)[-1])) (*e)--;
    while (s < *e && isspace((unsigned char)*s)) s++;
    return s;
}

static int name_is(const char *s, const char *e, const char *name)
{
    return (size_t)(e - s) == strlen(name) && strncasecmp(s, name, e - s) == 0;
}

/* If the line is "[section]" returns 1 and sets *is_match to whether it names app. */
static int section_line(const char *s, const char *e, const char *app, int *is_match)
{
    if (e - s < 2 || *s != '[' || e[-1] != ']') return 0;
    s++; e--;
    while (s < e && isspace((unsigned char)*s)) s++;
    while (e > s && isspace((unsigned char)e[-1])) e--;
    *is_match = name_is(s, e, app);
    return 1;
}

/* If the line is "key=value" for key, returns the trimmed value start (end in *ve). */
static char *key_value(char *s, char *e, const char *key, char **ve)
{
    char *eq = memchr(s, '=', e - s), *k = eq;
    if (!eq || *s == ';') return NULL;
    while (k > s && isspace((unsigned char)k[-1])) k--;
    if (!name_is(s, k, key)) return NULL;
    for (eq++; eq < e && isspace((unsigned char)*eq); eq++) ;
    *ve = e;
    return eq;
}

int GetPrivateProfileStringA(const char *app, const char *key, const char *def,
                             char *ret, int size, const char *file)
{
    long len;
    char *text = read_file(file, &len), *pos = text, *s, *e, *v = NULL, *ve = NULL;
    int in_app = 0, is_match, n;
    if (size <= 0) return 0;
    while (text && (s = next_line(&pos, &e)))
        if (section_line(s, e, app, &is_match)) in_app = is_match;
        else if (in_app && (v = key_value(s, e, key, &ve))) break;
    if (!v) {
        v = (char *)(def ? def : "");
        for (ve = v + strlen(v); ve > v && ve[-1] == ' '; ve--) ;
    }
    n = ve - v < size - 1 ? (int)(ve - v) : size - 1;
    memcpy(ret, v, n);
    ret[n] = '\0';
    free(text);
    return n;
}

int WritePrivateProfileStringA(const char *app, const char *key, const char *value, const char *file)
{
    long len = 0;
    char *text = read_file(file, &len), *pos, *s, *e, *line, *ve;
    char *insert_at = NULL, *line_start = NULL, *line_end = NULL;
    int in_app = 0, is_match, found_app = 0;
    FILE *f;
    if (!app || !key || !value) return 0;
    if (!text) { text = calloc(1, 1); len = 0; }
    /* Find the key's line to replace, or the end of the section's last line to insert after. */
    for (pos = text; (line = pos, s = next_line(&pos, &e)); ) {
        if (section_line(s, e, app, &is_match)) {
            in_app = is_match;
            if (is_match) { found_app = 1; insert_at = pos; }
        } else if (in_app && key_value(s, e, key, &ve)) {
            line_start = line; line_end = pos;
            break;
        } else if (in_app && s < e) insert_at = pos;
    }
    f = fopen(file, "wb");
    if (!f) { free(text); return 0; }
    if (line_start) {
        fwrite(text, 1, line_start - text, f);
        fprintf(f, "%s=%s\r\n", key, value);
        fputs(line_end, f);
    } else if (found_app) {
        fwrite(text, 1, insert_at - text, f);
        if (insert_at > text && insert_at[-1] != '\n') fputs("\r\n", f);
        fprintf(f, "%s=%s\r\n", key, value);
        fputs(insert_at, f);
    } else {
        fputs(text, f);
        if (len > 0 && text[len - 1] != '\n') fputs("\r\n", f);
        fprintf(f, "[%s]\r\n%s=%s\r\n", app, key, value);
    }
    fclose(f);
    free(text);
    return 1;
}

static int is_heading(const char *s)
{
    return strncmp(s, CHAPTER_MARK, strlen(CHAPTER_MARK)) == 0;
}

int Decrypt(const char *src, const char *dest, int chap, int sect, int para)
{
    long len;
    char *text = read_file(src, &len), *pos = text, *s, *e;
    int c = 0, p = 0, in_para = 0, starts, wrote = 0;
    FILE *out;
    (void)sect;
    if (!text) return 0;
    out = fopen(dest, "wb");
    if (!out) { free(text); return 0; }
    while ((s = next_line(&pos, &e))) {
        starts = 1;
        if (is_heading(s)) { c++; p = 0; in_para = 0; }
        else if (s == e) { in_para = 0; continue; }
        else if (!in_para) { p++; in_para = 1; }
        else starts = 0;
        if (c == 0 || (chap != -1 && c != chap) || (para != -1 && p != para)) continue;
        /* Paragraphs written are separated by CR LF. */
        if (starts && wrote) fputs("\r\n", out);
        fwrite(s, 1, e - s, out);
        wrote = 1;
    }
    fclose(out);
    free(text);
    return wrote;
}
