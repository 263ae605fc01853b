/*
 * Stand-in for ole32's CoCreateInstance, built as libole32.so beside the exe and found through
 * LD_LIBRARY_PATH (Mono's own COM interop calls it from mscorlib, where the program's dllmap does
 * not reach). Mono aborts the process when a COM object cannot be created, so the one class the
 * program creates is here: CUrlHistory, IE's history store, whose IUrlHistoryStg2.ClearHistory
 * removes the visited URLs ("Visited:" entries) of the URL-cache folder ICP_URLCACHE (see
 * winapi.c). Its other methods answer E_NOTIMPL.
 */
#define _GNU_SOURCE
#include <dirent.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>
#include <unistd.h>

typedef struct { unsigned int a; unsigned short b, c; unsigned char d[8]; } GUID;

static const GUID CLSID_CUrlHistory = { 0x3C374A40, 0xBAE4, 0x11CF, { 0xBF, 0x7D, 0x00, 0xAA, 0x00, 0x69, 0x46, 0xEE } };
static const GUID IID_IUnknown = { 0, 0, 0, { 0xC0, 0, 0, 0, 0, 0, 0, 0x46 } };
static const GUID IID_IUrlHistoryStg = { 0x3C374A41, 0xBAE4, 0x11CF, { 0xBF, 0x7D, 0x00, 0xAA, 0x00, 0x69, 0x46, 0xEE } };
static const GUID IID_IUrlHistoryStg2 = { 0xAFA0DC11, 0xC313, 0x11D0, { 0x83, 0x1A, 0x00, 0xC0, 0x4F, 0xD5, 0xAE, 0x38 } };

static int QueryInterface(void *self, const GUID *iid, void **out)
{
	*out = !memcmp(iid, &IID_IUnknown, sizeof *iid) || !memcmp(iid, &IID_IUrlHistoryStg, sizeof *iid) ||
		!memcmp(iid, &IID_IUrlHistoryStg2, sizeof *iid) ? self : NULL;
	return *out ? 0 : 0x80004002; /* E_NOINTERFACE */
}

/* One object for the process, never freed. */
static unsigned int AddRef(void *self) { return 1; }
static unsigned int Release(void *self) { return 1; }
static int NotImplemented(void) { return 0x80004001; }

static int ClearHistory(void *self)
{
	const char *folder = getenv("ICP_URLCACHE");
	char path[4096], *line = NULL;
	size_t capacity = 0;
	DIR *d;
	struct dirent *e;
	if (folder == NULL || *folder == 0 || (d = opendir(folder)) == NULL) return 0;
	while ((e = readdir(d)) != NULL) {
		struct stat st;
		snprintf(path, sizeof path, "%s/%s", folder, e->d_name);
		FILE *f = stat(path, &st) == 0 && S_ISREG(st.st_mode) ? fopen(path, "r") : NULL;
		if (f == NULL) continue;
		ssize_t n = getline(&line, &capacity, f);
		fclose(f);
		if (n > 0 && strncmp(line, "Visited:", 8) == 0) unlink(path);
	}
	closedir(d);
	free(line);
	return 0;
}

/* IUnknown, then IUrlHistoryStg (AddUrl, DeleteUrl, QueryUrl, BindToObject, EnumUrls), then
   IUrlHistoryStg2 (AddUrlAndNotify, ClearHistory). */
static void *vtable[] = { QueryInterface, AddRef, Release, NotImplemented, NotImplemented, NotImplemented,
	NotImplemented, NotImplemented, NotImplemented, ClearHistory };
static struct { void **vtable; } history = { vtable };

int CoCreateInstance(const GUID *clsid, void *outer, int context, const GUID *iid, void **object)
{
	if (memcmp(clsid, &CLSID_CUrlHistory, sizeof *clsid) != 0) {
		*object = NULL;
		return 0x80040154; /* REGDB_E_CLASSNOTREG */
	}
	return QueryInterface(&history, iid, object);
}
