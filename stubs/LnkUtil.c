/* Stand-in for LnkUtil.dll, the native object-file library, which cannot be had here.
 * It keeps the objects (name, parent) and their slots (name, value, units) in memory and
 * writes them to a plain text file. Each call returns 0 on success, non-zero on failure.
 * The symbols carry the names of the ordinals that CreateD0.vb binds to. */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

typedef struct Slot { char *name, *value, *units; struct Slot *next; } Slot;
typedef struct Object { char *name, *parent; Slot *slots; struct Object *next; } Object;

static Object *objects;
static char *file_name;

static char *copy(const char *s) { return s ? strdup(s) : NULL; }

static void clear(void)
{
    while (objects) {
        Object *o = objects;
        objects = o->next;
        while (o->slots) {
            Slot *s = o->slots;
            o->slots = s->next;
            free(s->name); free(s->value); free(s->units); free(s);
        }
        free(o->name); free(o->parent); free(o);
    }
    free(file_name);
    file_name = NULL;
}

static Object *find_object(const char *name)
{
    Object *o;
    for (o = objects; o; o = o->next)
        if (strcmp(o->name, name) == 0) return o;
    return NULL;
}

int LU_Initialize(const char *product, int init_db) __asm__("\"#1\"");
int LU_Initialize(const char *product, int init_db)
{
    (void)product; (void)init_db;
    clear();
    return 0;
}

int LU_Terminate(void) __asm__("\"#2\"");
int LU_Terminate(void)
{
    clear();
    return 0;
}

int LU_CreateObject(const char *name, const char *parent) __asm__("\"#3\"");
int LU_CreateObject(const char *name, const char *parent)
{
    Object *o, **end;
    if (!name || !*name) return 1;
    if (find_object(name)) return 0;
    o = calloc(1, sizeof *o);
    if (!o) return 1;
    o->name = copy(name);
    o->parent = copy(parent ? parent : "");
    for (end = &objects; *end; end = &(*end)->next) ;
    *end = o;
    return 0;
}

/* The file is the name given, backslashes read as "/", its own name in lower case with ".aee". */
int LU_CreateObjectFile(const char *name) __asm__("\"#4\"");
int LU_CreateObjectFile(const char *name)
{
    char *p, *base;
    if (!name || !*name) return 1;
    free(file_name);
    file_name = malloc(strlen(name) + 5);
    if (!file_name) return 1;
    strcpy(file_name, name);
    for (p = file_name; *p; p++)
        if (*p == '\\') *p = '/';
    base = strrchr(file_name, '/');
    for (p = base ? base + 1 : file_name; *p; p++)
        *p = (char)tolower((unsigned char)*p);
    strcat(file_name, ".aee");
    return 0;
}

/* A slot written on an object not yet created creates the object; a slot written again is
 * replaced. */
int LU_WriteSlotValue(const char *object, const char *slot, const char *value, const char *units) __asm__("\"#5\"");
int LU_WriteSlotValue(const char *object, const char *slot, const char *value, const char *units)
{
    Object *o;
    Slot *s, **end;
    if (!slot || !*slot || LU_CreateObject(object, "") != 0) return 1;
    o = find_object(object);
    for (end = &o->slots; *end; end = &(*end)->next)
        if (strcmp((*end)->name, slot) == 0) break;
    s = *end;
    if (!s) {
        s = calloc(1, sizeof *s);
        if (!s) return 1;
        s->name = copy(slot);
        *end = s;
    }
    free(s->value); free(s->units);
    s->value = copy(value ? value : "");
    s->units = copy(units);
    return 0;
}

/* Writes each object, then its slots; a line feed inside a value starts an indented line. */
int LU_SaveObjectFile(void) __asm__("\"#10\"");
int LU_SaveObjectFile(void)
{
    Object *o;
    Slot *s;
    const char *c;
    FILE *f;
    if (!file_name || !(f = fopen(file_name, "w"))) return 1;
    for (o = objects; o; o = o->next) {
        fprintf(f, "OBJECT %s\n", o->name);
        if (*o->parent) fprintf(f, "  PARENT %s\n", o->parent);
        for (s = o->slots; s; s = s->next) {
            fprintf(f, "  SLOT %s = ", s->name);
            for (c = s->value; *c; c++) {
                fputc(*c, f);
                if (*c == '\n') fputs("      ", f);
            }
            if (s->units) fprintf(f, " [%s]", s->units);
            fputc('\n', f);
        }
    }
    return fclose(f) == 0 ? 0 : 1;
}
