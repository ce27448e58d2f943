/* Stand-in for Windows Installer's msi.dll: MsiEnumClients and MsiGetProductInfo answer from the products under Mono's registry key HKLM\Software\Microsoft\Windows\CurrentVersion\Uninstall. */
#include <ctype.h>
#include <dirent.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>

#define ERROR_MORE_DATA 234
#define ERROR_NO_MORE_ITEMS 259
#define ERROR_UNKNOWN_PRODUCT 1605
#define ERROR_UNKNOWN_PROPERTY 1608

/* The folder of Mono's Uninstall key (Mono keeps key names lower case on disk), or of one product below it. */
static void key_path(char *path, size_t size, const char *product)
{
    const char *root = getenv("MONO_REGISTRY_PATH");
    char *tail;
    snprintf(path, size, "%s/LocalMachine/software/microsoft/windows/currentversion/uninstall/",
             root && *root ? root : "/etc/mono/registry");
    for (tail = path + strlen(path), strncat(path, product ? product : "", size - strlen(path) - 1); *tail; tail++)
        *tail = tolower((unsigned char)*tail);
}

/* Copies the text of the named value from the key's values.xml into out; 0 when it is not there. */
static int read_value(const char *key, const char *name, char *out, size_t size)
{
    static const char *ent[] = {"&amp;", "&", "&lt;", "<", "&gt;", ">", "&quot;", "\"", "&apos;", "'"};
    char file[4200], pattern[300], xml[65536], *p, *end = NULL;
    size_t len = 0, i, n;
    FILE *f;
    snprintf(file, sizeof file, "%s/values.xml", key);
    if (!(f = fopen(file, "rb"))) return 0;
    n = fread(xml, 1, sizeof xml - 1, f);
    xml[n] = 0;
    fclose(f);
    snprintf(pattern, sizeof pattern, "<value name=\"%s\"", name);
    if (!(p = strstr(xml, pattern)) || !(p = strchr(p, '>')) || !(end = strstr(++p, "</value>"))) return 0;
    while (p < end && len + 1 < size) {
        for (i = 0; i < 10 && strncmp(p, ent[i], strlen(ent[i])) != 0; i += 2) {}
        out[len++] = i < 10 ? *ent[i + 1] : *p;
        p += i < 10 ? strlen(ent[i]) : 1;
    }
    out[len] = 0;
    return 1;
}

static int by_name(const void *a, const void *b)
{
    return strcmp(*(char *const *)a, *(char *const *)b);
}

/* Writes the code of the index-th product (in code order) whose DisplayName holds the component's name. */
unsigned MsiEnumClients(const char *component, unsigned index, char *productBuf)
{
    char path[4096], key[4200], name[1024], *codes[1024];
    struct dirent *e;
    DIR *d;
    int count = 0, i, c;
    unsigned result = ERROR_NO_MORE_ITEMS;
    key_path(path, sizeof path, NULL);
    if (!(d = opendir(path))) return result;
    while ((e = readdir(d)) && count < 1024)
        if (strlen(e->d_name) == 38 && e->d_name[0] == '{') codes[count++] = strdup(e->d_name);
    closedir(d);
    qsort(codes, count, sizeof *codes, by_name);
    for (i = 0; i < count; i++) {
        snprintf(key, sizeof key, "%s%s", path, codes[i]);
        if (result != 0 && read_value(key, "DisplayName", name, sizeof name) && strstr(name, component) && index-- == 0) {
            for (c = 0; c <= 38; c++) productBuf[c] = toupper((unsigned char)codes[i][c]);
            result = 0;
        }
        free(codes[i]);
    }
    return result;
}

/* Reads a property of an installed product: ProductName is its DisplayName, other properties go by their own name. */
int MsiGetProductInfo(const char *product, const char *property, char *valueBuf, int *length)
{
    char key[4096], value[4096];
    int n;
    key_path(key, sizeof key, product);
    if (access(key, F_OK) != 0) return ERROR_UNKNOWN_PRODUCT;
    if (!read_value(key, strcmp(property, "ProductName") == 0 ? "DisplayName" : property, value, sizeof value))
        return ERROR_UNKNOWN_PROPERTY;
    n = (int)strlen(value);
    if (n >= *length) {
        *length = n;
        return ERROR_MORE_DATA;
    }
    strcpy(valueBuf, value);
    *length = n;
    return 0;
}
