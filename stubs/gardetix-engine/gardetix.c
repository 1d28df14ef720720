/*
 * Stand-in for the native handwriting-recognition engine (libgardetix) that the managed bindings
 * com.gardetix.engine and com.gardetix.text call through com.gardetix.impl.engine.Library. It is
 * not the engine: it serves only the entry points and interface functions that the program's
 * recognition path reaches (engine, recognizer, float input, resources, result, candidates).
 *
 * The engine refuses every certificate: it holds no key. Only a test's own call to
 * gxRegisterTestCertificate makes it accept the one certificate the test hands in.
 *
 * Resources: a file whose data starts with "GXAK" loads as cursive alphabet knowledge, "GXLK" as a
 * lexicon. Recognition reads each stroke's shape from its points and writes one character per
 * stroke: '.' a dot, 'o' a closed loop, 'l' an upright line, '-' a flat line, '/' or '\' a
 * slanted line, and a space where the gap to the previous stroke is wider than half the largest
 * stroke.
 */
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <math.h>

#define EXPORT __attribute__((visibility("default")))

enum { T_INPUT = 108, T_RECOGNIZER = 303, T_CURSIVE_AK = 309, T_LEXICON = 315, T_RESULT = 321,
       T_CANDIDATES = 322 };

enum { E_INVALID_ARGUMENT = 0x01000000, E_INVALID_STATE = 0x03000000, E_NO_SUCH_OBJECT = 0x01010002,
       E_INVALID_VERSION = 0x01020000, E_INVALID_CERTIFICATE = 0x01020001, E_INVALID_OBJECT = 0x01020003,
       E_NO_SUCH_ELEMENT = 0x01020006, E_INVALID_USER_BUFFER = 0x01030000, E_NO_SUCH_TYPE = 0x01040000,
       E_NO_SUCH_INTERFACE = 0x01040003, E_UNSUPPORTED_SERIALIZATION = 0x01040006,
       E_MISSING_ALPHABET_KNOWLEDGE = 0x03020000, E_MISSING_SOURCE = 0x03020001 };

#define VERSION 0x07020001u

typedef struct Object {
    struct Object *next;
    int type, refs;
    struct Object *link[3]; /* recognizer: alphabet knowledge, linguistic knowledge, source */
    int state;              /* recognizer: has run; candidates: past the last one */
    char *data;             /* resource bytes, input strokes (count, x, y, x, y...) or label */
    size_t size;
} Object;

typedef struct { Object *objects; int error; const char *message; } Engine;

typedef struct { uint8_t *bytes; size_t byteCount; } voString;

static int lastError;
static const char *lastMessage;
static unsigned char *testCertificate;
static size_t testCertificateLength;

static uint8_t fail(Engine *e, int code, const char *message)
{
    if (e) { e->error = code; e->message = message; }
    else { lastError = code; lastMessage = message; }
    return 0;
}

/* The test entry point: the only way a certificate comes to be accepted. */
EXPORT uint8_t gxRegisterTestCertificate(const void *certificate, size_t length)
{
    if (length == 0) return fail(NULL, E_INVALID_ARGUMENT, "invalid certificate: empty");
    free(testCertificate);
    testCertificate = malloc(length);
    memcpy(testCertificate, certificate, length);
    testCertificateLength = length;
    return 1;
}

EXPORT Engine *gxCreateEngine(uint32_t version, const void *certificate, size_t length)
{
    if (version != VERSION) {
        fail(NULL, E_INVALID_VERSION, "invalid version: the native engine is 7.2.1");
        return NULL;
    }
    if (!testCertificate || length != testCertificateLength || memcmp(certificate, testCertificate, length)) {
        fail(NULL, E_INVALID_CERTIFICATE, "invalid certificate: not accepted by this engine");
        return NULL;
    }
    return calloc(1, sizeof(Engine));
}

EXPORT void gxDestroyEngine(Engine *e)
{
    while (e->objects) {
        Object *o = e->objects;
        e->objects = o->next;
        free(o->data);
        free(o);
    }
    free(e);
}

/* Gives the pending error and clears it; a NULL engine reads the error of gxCreateEngine. */
EXPORT int gxGetError(Engine *e, const char **message)
{
    int *code = e ? &e->error : &lastError;
    int result = *code;
    *message = result ? (e ? e->message : lastMessage) : NULL;
    *code = 0;
    return result;
}

static Object *create(Engine *e, int type)
{
    Object *o = calloc(1, sizeof(Object));
    o->type = type;
    o->refs = 1;
    o->next = e->objects;
    e->objects = o;
    return o;
}

static void setData(Object *o, const void *data, size_t size)
{
    free(o->data);
    o->data = malloc(size ? size : 1);
    memcpy(o->data, data, size);
    o->size = size;
}

static void release(Engine *e, Object *o)
{
    if (!o || --o->refs > 0) return;
    for (Object **p = &e->objects; *p; p = &(*p)->next)
        if (*p == o) { *p = o->next; break; }
    for (int i = 0; i < 3; i++) release(e, o->link[i]);
    free(o->data);
    free(o);
}

static Object *find(Engine *e, void *reference)
{
    for (Object *o = e->objects; o; o = o->next)
        if (o == reference) return o;
    fail(e, E_NO_SUCH_OBJECT, "no such object in this engine");
    return NULL;
}

EXPORT Object *gxCreateObject(Engine *e, int type, const void *initializer, uint32_t size)
{
    if (type == T_INPUT || type == T_RECOGNIZER) return create(e, type);
    fail(e, E_NO_SUCH_TYPE, "no such type: the engine creates recognizers and float inputs");
    return NULL;
}

/* The format is told by the data's header, whatever the media type. */
EXPORT Object *gxLoadObject(Engine *e, const char *data, size_t length, const char *mediaType)
{
    int type = length >= 4 && !memcmp(data, "GXAK", 4) ? T_CURSIVE_AK
             : length >= 4 && !memcmp(data, "GXLK", 4) ? T_LEXICON : 0;
    if (!type) {
        fail(e, E_UNSUPPORTED_SERIALIZATION, "unsupported serialization: not a resource of this engine");
        return NULL;
    }
    Object *o = create(e, type);
    setData(o, data, length);
    return o;
}

EXPORT int gxGetType(Engine *e, void *reference)
{
    Object *o = find(e, reference);
    return o ? o->type : -1;
}

EXPORT uint8_t gxReleaseObject(Engine *e, void *reference)
{
    Object *o = find(e, reference);
    if (!o) return 0;
    release(e, o);
    return 1;
}

static uint8_t attach(Engine *e, Object *t, Object *o)
{
    int slot = o->type == T_CURSIVE_AK ? 0 : o->type == T_LEXICON ? 1 : -1;
    if (slot < 0) return fail(e, E_INVALID_OBJECT, "invalid object: not a resource of the recognizer");
    o->refs++;
    release(e, t->link[slot]);
    t->link[slot] = o;
    return 1;
}

static uint8_t clearRecognizer(Engine *e, Object *t, uint8_t keepMemory)
{
    t->state = 0;
    t->size = 0;
    return 1;
}

static uint8_t setSource(Engine *e, Object *t, Object *source)
{
    if (source) source->refs++;
    release(e, t->link[2]);
    t->link[2] = source;
    return 1;
}

static uint8_t clearInput(Engine *e, Object *t, uint8_t keepMemory)
{
    t->size = 0;
    return 1;
}

static uint8_t addStroke(Engine *e, Object *t, const char *x, size_t xStride, const char *y,
                         size_t yStride, uint32_t count)
{
    if (count == 0) return 1;
    size_t added = (1 + 2 * (size_t)count) * sizeof(float);
    t->data = realloc(t->data, t->size + added);
    float *p = (float *)(t->data + t->size);
    *p++ = (float)count;
    for (uint32_t i = 0; i < count; i++) {
        *p++ = *(const float *)(x + i * xStride);
        *p++ = *(const float *)(y + i * yStride);
    }
    t->size += added;
    return 1;
}

/* box: left, top, right, bottom of the stroke s (s[0] = point count, then x, y pairs). */
static void bounds(const float *s, float box[4])
{
    box[0] = box[2] = s[1];
    box[1] = box[3] = s[2];
    for (int i = 1; i < (int)s[0]; i++) {
        float x = s[1 + 2 * i], y = s[2 + 2 * i];
        if (x < box[0]) box[0] = x;
        if (x > box[2]) box[2] = x;
        if (y < box[1]) box[1] = y;
        if (y > box[3]) box[3] = y;
    }
}

static char shape(const float *s, const float box[4], float scale)
{
    int n = (int)s[0];
    float w = box[2] - box[0], h = box[3] - box[1], extent = w > h ? w : h;
    float dx = s[2 * n - 1] - s[1], dy = s[2 * n] - s[2];
    if (n == 1 || extent <= 0.2f * scale) return '.';
    if (n >= 4 && sqrtf(dx * dx + dy * dy) <= 0.25f * extent) return 'o';
    if (w <= 0.4f * h) return 'l';
    if (h <= 0.4f * w) return '-';
    return dx * dy < 0 ? '/' : '\\'; /* y grows downwards */
}

static uint8_t run(Engine *e, Object *t, void *progress, void *userParam)
{
    if (t->state) return fail(e, E_INVALID_STATE, "invalid state: the recognizer has run, clear it first");
    Object *input = t->link[2];
    if (!input) return fail(e, E_MISSING_SOURCE, "missing source: no input set on the recognizer");
    if (!t->link[0]) return fail(e, E_MISSING_ALPHABET_KNOWLEDGE, "missing alphabet knowledge: attach one");
    const float *f = (const float *)input->data, *end = (const float *)(input->data + input->size);
    float box[4], previousRight = 0, scale = 0;
    for (const float *s = f; s < end; s += 1 + 2 * (int)s[0]) {
        bounds(s, box);
        if (box[2] - box[0] > scale) scale = box[2] - box[0];
        if (box[3] - box[1] > scale) scale = box[3] - box[1];
    }
    char *label = malloc(input->size / sizeof(float) + 1);
    size_t length = 0;
    for (const float *s = f; s < end; s += 1 + 2 * (int)s[0]) {
        bounds(s, box);
        if (length && box[0] - previousRight > 0.5f * scale) label[length++] = ' ';
        label[length++] = shape(s, box, scale);
        previousRight = box[2];
    }
    setData(t, label, length);
    free(label);
    t->state = 1;
    return 1;
}

static Object *getResult(Engine *e, Object *t)
{
    if (!t->state) {
        fail(e, E_INVALID_STATE, "invalid state: the recognizer has not run");
        return NULL;
    }
    Object *result = create(e, T_RESULT);
    setData(result, t->data, t->size);
    return result;
}

/* One candidate, the label; none when the input held no stroke. */
static Object *getCandidates(Engine *e, Object *t)
{
    Object *candidates = create(e, T_CANDIDATES);
    setData(candidates, t->data, t->size);
    candidates->state = t->size == 0;
    return candidates;
}

static int isAtEnd(Engine *e, Object *t)
{
    return t->state;
}

static uint8_t next(Engine *e, Object *t)
{
    if (t->state) return fail(e, E_NO_SUCH_ELEMENT, "no such element: past the last candidate");
    t->state = 1;
    return 1;
}

static uint8_t getLabel(Engine *e, Object *t, void *charset, voString *label)
{
    if (t->state) return fail(e, E_NO_SUCH_ELEMENT, "no such element: past the last candidate");
    if (label->bytes) {
        if (label->byteCount < t->size) return fail(e, E_INVALID_USER_BUFFER, "invalid user buffer: too small");
        memcpy(label->bytes, t->data, t->size);
    }
    label->byteCount = t->size;
    return 1;
}

static const struct { int type, iface, function; void *code; } functions[] = {
    { T_RECOGNIZER, 152, 0, (void *)attach },
    { T_RECOGNIZER, 163, 0, (void *)clearRecognizer },
    { T_RECOGNIZER, 163, 1, (void *)setSource },
    { T_RECOGNIZER, 164, 0, (void *)run },
    { T_RECOGNIZER, 401, 0, (void *)getResult },
    { T_INPUT, 154, 0, (void *)clearInput },
    { T_INPUT, 160, 12, (void *)addStroke },
    { T_RESULT, 354, 1, (void *)getCandidates },
    { T_CANDIDATES, 150, 0, (void *)isAtEnd },
    { T_CANDIDATES, 150, 1, (void *)next },
    { T_CANDIDATES, 355, 2, (void *)getLabel },
};

EXPORT void *gxGetInterfaceFunction(Engine *e, void *target, int iface, int function)
{
    Object *o = target ? find(e, target) : NULL;
    if (target && !o) return NULL;
    for (size_t i = 0; o && i < sizeof functions / sizeof functions[0]; i++)
        if (functions[i].type == o->type && functions[i].iface == iface && functions[i].function == function)
            return functions[i].code;
    fail(e, E_NO_SUCH_INTERFACE, "no such interface function on this object");
    return NULL;
}

EXPORT int gxImplements(Engine *e, int type, int iface)
{
    for (size_t i = 0; i < sizeof functions / sizeof functions[0]; i++)
        if (functions[i].type == type && functions[i].iface == iface) return 1;
    return 0;
}
