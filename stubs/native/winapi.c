/*
 * Stand-in for the Windows API DLLs the program calls (user32, gdi32, kernel32, shell32, wininet,
 * advapi32, dwmapi), built as libwinapi.so and mapped by the <dllmap> entries of
 * InstantCleanerPro.exe.config. Strings arrive as UTF-8 (Mono's CharSet.Auto on Linux), but for
 * SHFileOperation.
 *
 * Window-manager calls return neutral values, but for these:
 * - SendMessage and SendNotifyMessage to HWND_BROADCAST (0xFFFF) deliver the message to this process's
 *   own top-level windows (System.Windows.Forms' Application.OpenForms, through XplatUI.SendMessage:
 *   at once on the window's own thread, queued on another); other processes' windows are out of reach.
 * - FindWindow: the other programs' top-level windows are the files directly in the folder named
 *   by ICP_WINDOWS, each named by its window class and holding its title (first line). A window
 *   matches when its class and its title equal the given ones (case aside); a NULL one matches any.
 *   The handle is the file's inode.
 * The rest does the real work on this machine:
 * - CreateFile opens the file with Mono's own System.IO.FileStream (embedding API), so that
 *   `New FileStream(handle, ...)` accepts the handle; CloseHandle closes it through MonoIO.
 * - CreateFileMapping/MapViewOfFile: memory of this process (memfd_create), shared by the handles
 *   of the same name, freed when the last handle and view are closed. Windows' named mappings are
 *   machine-wide, but Mono's named mutex that tells a second copy of the program is process-local,
 *   so each start keeps its own mapping.
 * - GetDiskFreeSpace(Ex): statvfs. GetDriveType: statfs.
 * - Recycle bin: the XDG home trash, $XDG_DATA_HOME/Trash (default ~/.local/share/Trash), with
 *   files/ and info/. It is the bin of the root "/" (and of NULL or "" = all bins); other roots
 *   have an empty bin. Items = entries directly in files/, size = bytes of all files under it.
 * - URL cache (FindFirst/NextUrlCacheEntry, DeleteUrlCacheEntry): the folder named by ICP_URLCACHE. Every regular file
 *   directly in it is one entry; its first line (UTF-8, up to '\n') is the entry's name, e.g.
 *   "Cookie:user@example.com/", "Visited: user@http://example.com/", "http://example.com/a.png";
 *   the file is the entry's local file and its length the entry's size.
 * - Credentials (CredDelete): the folder named by ICP_CREDENTIALS, laid out as the URL cache,
 *   first line = target name; all of them are generic credentials (type 1).
 * - SHFileOperation (its W form, UTF-16): FO_COPY of files.
 * - ExitWindowsEx never shuts down: it appends a line to the file named by ICP_SHUTDOWN_LOG
 *   (stderr when unset).
 */
#define _GNU_SOURCE
#include <dirent.h>
#include <errno.h>
#include <fcntl.h>
#include <ftw.h>
#include <iconv.h>
#include <libgen.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/mman.h>
#include <sys/stat.h>
#include <sys/statfs.h>
#include <sys/statvfs.h>
#include <unistd.h>

/* Mono embedding API, resolved from the mono executable that loads this library. */
typedef void MonoObject;
void *mono_domain_get(void);
void *mono_get_corlib(void);
void *mono_class_from_name(void *image, const char *name_space, const char *name);
void *mono_image_loaded(const char *name);
void *mono_class_get_method_from_name(void *klass, const char *name, int param_count);
void *mono_method_desc_new(const char *name, int include_namespace);
void *mono_method_desc_search_in_class(void *desc, void *klass);
MonoObject *mono_object_new(void *domain, void *klass);
MonoObject *mono_runtime_invoke(void *method, void *obj, void **params, MonoObject **exc);
MonoObject *mono_string_new(void *domain, const char *text);
void *mono_object_unbox(MonoObject *obj);

typedef int BOOL;
#define INVALID_HANDLE_VALUE ((void *)(intptr_t)-1)

/* ---- user32, gdi32, dwmapi: no window manager of Windows here ---- */

#define HWND_BROADCAST ((void *)(intptr_t)0xFFFF)

/* Sends the message to each of this process's open forms. */
static void send_to_own_windows(int msg, int wparam, int lparam)
{
	static void *get_open_forms, *get_count, *get_item, *get_handle, *send;
	void *forms_image = mono_image_loaded("System.Windows.Forms");
	MonoObject *exc = NULL;
	if (forms_image == NULL) return;  /* no window in this process */
	if (send == NULL) {
		get_open_forms = mono_class_get_method_from_name(mono_class_from_name(forms_image, "System.Windows.Forms", "Application"), "get_OpenForms", 0);
		get_count = mono_class_get_method_from_name(mono_class_from_name(mono_get_corlib(), "System.Collections", "ReadOnlyCollectionBase"), "get_Count", 0);
		get_item = mono_method_desc_search_in_class(mono_method_desc_new(":get_Item(int)", 0), mono_class_from_name(forms_image, "System.Windows.Forms", "FormCollection"));
		get_handle = mono_class_get_method_from_name(mono_class_from_name(forms_image, "System.Windows.Forms", "Control"), "get_Handle", 0);
		send = mono_class_get_method_from_name(mono_class_from_name(forms_image, "System.Windows.Forms", "XplatUI"), "SendMessage", 4);
	}
	MonoObject *forms = mono_runtime_invoke(get_open_forms, NULL, NULL, &exc);
	int count = *(int *)mono_object_unbox(mono_runtime_invoke(get_count, forms, NULL, &exc));
	/* The handles first: a window's answer may open or close forms. */
	intptr_t handles[count > 0 ? count : 1], w = wparam, l = lparam;
	for (int i = 0; i < count; i++) {
		void *args[] = { &i };
		handles[i] = *(intptr_t *)mono_object_unbox(mono_runtime_invoke(get_handle, mono_runtime_invoke(get_item, forms, args, &exc), NULL, &exc));
	}
	for (int i = 0; i < count; i++) {
		void *args[] = { &handles[i], &msg, &w, &l };
		mono_runtime_invoke(send, NULL, args, &exc);
	}
}

int SendMessage(void *hwnd, int msg, int wparam, int lparam)
{
	if (hwnd == HWND_BROADCAST) send_to_own_windows(msg, wparam, lparam);
	return 0;
}

BOOL SendNotifyMessage(void *hwnd, int msg, int wparam, int lparam)
{
	if (hwnd == HWND_BROADCAST) send_to_own_windows(msg, wparam, lparam);
	return 1;
}

BOOL RegisterHotKey(void *hwnd, int id, int modifiers, int vk) { return 1; }
BOOL UnregisterHotKey(void *hwnd, int id) { return 1; }
BOOL SetForegroundWindow(void *hwnd) { return 1; }
void *GetForegroundWindow(void) { return NULL; }
void *FindWindow(const char *class_name, const char *window_name)
{
	const char *folder = getenv("ICP_WINDOWS");
	char path[4096], *title = NULL;
	size_t capacity = 0;
	void *found = NULL;
	DIR *d;
	struct dirent *e;
	if (folder == NULL || *folder == 0 || (d = opendir(folder)) == NULL) return NULL;
	while (found == NULL && (e = readdir(d)) != NULL) {
		struct stat st;
		snprintf(path, sizeof path, "%s/%s", folder, e->d_name);
		FILE *f = stat(path, &st) == 0 && S_ISREG(st.st_mode) ? fopen(path, "r") : NULL;
		if (f == NULL) continue;
		ssize_t n = getline(&title, &capacity, f);
		fclose(f);
		if (n > 0 && title[n - 1] == '\n') title[--n] = 0;
		if ((class_name == NULL || strcasecmp(e->d_name, class_name) == 0) &&
		    (window_name == NULL || strcasecmp(n >= 0 ? title : "", window_name) == 0))
			found = (void *)(intptr_t)st.st_ino;
	}
	closedir(d);
	free(title);
	return found;
}
BOOL UpdateLayeredWindow(void *hwnd, void *hdc_dst, void *pt_dst, void *size, void *hdc_src,
                         void *pt_src, int key, void *blend, int flags) { return 1; }
void *GetDC(void *hwnd) { return NULL; }
int ReleaseDC(void *hwnd, void *hdc) { return 1; }
void *CreateCompatibleDC(void *hdc) { return NULL; }
BOOL DeleteDC(void *hdc) { return 1; }
void *SelectObject(void *hdc, void *obj) { return NULL; }
BOOL DeleteObject(void *obj) { return 1; }
int DwmIsCompositionEnabled(BOOL *enabled) { *enabled = 0; return 0; }
int DwmExtendFrameIntoClientArea(void *hwnd, void *margins) { return 0; }

/* ---- handles of this library: file mappings, their views, the process token ---- */

struct object { struct object *next; int fd; void *view; size_t size; char *name; };
static struct object *objects;

static struct object *new_object(int fd, void *view, size_t size)
{
	struct object *o = calloc(1, sizeof *o);
	o->next = objects; o->fd = fd; o->view = view; o->size = size;
	return objects = o;
}

/* Unlinks and returns the object that is the handle h (or has the view h). */
static struct object *take_object(void *h, int by_view)
{
	for (struct object **p = &objects; *p; p = &(*p)->next)
		if (by_view ? (*p)->view == h : (void *)*p == h) {
			struct object *o = *p;
			*p = o->next;
			return o;
		}
	return NULL;
}

void *CreateFileMapping(void *file, void *attributes, int protect, int size_high, int size_low, const char *name)
{
	off_t size = ((off_t)(unsigned)size_high << 32) | (unsigned)size_low;
	struct stat st;
	int fd = -1;
	if (file != INVALID_HANDLE_VALUE || name == NULL) return NULL;
	/* A handle of the same name still open: the same memory. */
	for (struct object *o = objects; o && fd < 0; o = o->next)
		if (o->name && strcmp(o->name, name) == 0) fd = dup(o->fd);
	if (fd < 0) fd = memfd_create(name, 0);
	if (fd < 0) return NULL;
	if (fstat(fd, &st) == 0 && st.st_size < size) ftruncate(fd, size);
	struct object *mapping = new_object(fd, NULL, size);
	mapping->name = strdup(name);
	return mapping;
}

void *MapViewOfFile(void *mapping, int access, int offset_high, int offset_low, int bytes)
{
	struct object *m = mapping;
	off_t offset = ((off_t)(unsigned)offset_high << 32) | (unsigned)offset_low;
	size_t size = bytes ? (size_t)bytes : m->size - offset;
	void *view = mmap(NULL, size, PROT_READ | PROT_WRITE, MAP_SHARED, m->fd, offset);
	if (view == MAP_FAILED) return NULL;
	new_object(-1, view, size);
	return view;
}

BOOL UnmapViewOfFile(void *address)
{
	struct object *o = take_object(address, 1);
	if (o == NULL) return 0;
	munmap(o->view, o->size);
	free(o);
	return 1;
}

/* ---- kernel32: files and disks ---- */

static void *corlib_class(const char *name_space, const char *name)
{
	return mono_class_from_name(mono_get_corlib(), name_space, name);
}

void *CreateFile(const char *name, int access, int share, void *security, int disposition, int flags, void *template_file)
{
	static void *ctor, *get_handle, *get_value, *set_invalid;
	void *domain = mono_domain_get(), *stream_class = corlib_class("System.IO", "FileStream");
	MonoObject *exc = NULL;
	if (ctor == NULL) {
		void *handle_class = corlib_class("System.Runtime.InteropServices", "SafeHandle");
		ctor = mono_method_desc_search_in_class(mono_method_desc_new(
			":.ctor(string,System.IO.FileMode,System.IO.FileAccess,System.IO.FileShare,int,System.IO.FileOptions)", 1), stream_class);
		get_handle = mono_class_get_method_from_name(stream_class, "get_SafeFileHandle", 0);
		get_value = mono_class_get_method_from_name(handle_class, "DangerousGetHandle", 0);
		set_invalid = mono_class_get_method_from_name(handle_class, "SetHandleAsInvalid", 0);
	}
	/* CREATE_NEW..TRUNCATE_EXISTING (1-5) are FileMode 1-5; FILE_SHARE_* are FileShare's bits;
	   FileOptions has the values of the FILE_FLAG_* it knows. */
	int file_access = ((access & 0x80000000) ? 1 : 0) | ((access & 0x40000000) ? 2 : 0);
	int file_share = share & 7, buffer_size = 4096;
	int options = flags & (0x80000000 | 0x10000000 | 0x08000000 | 0x04000000);
	void *args[] = { mono_string_new(domain, name), &disposition, &file_access, &file_share, &buffer_size, &options };
	MonoObject *stream = mono_object_new(domain, stream_class);
	mono_runtime_invoke(ctor, stream, args, &exc);
	if (exc) return INVALID_HANDLE_VALUE;
	/* Take the handle out of the stream and make the stream forget it. */
	MonoObject *safe_handle = mono_runtime_invoke(get_handle, stream, NULL, &exc);
	void *handle = *(void **)mono_object_unbox(mono_runtime_invoke(get_value, safe_handle, NULL, &exc));
	mono_runtime_invoke(set_invalid, safe_handle, NULL, &exc);
	return handle;
}

BOOL CloseHandle(void *handle)
{
	static void *close_method;
	struct object *o = take_object(handle, 0);
	if (o) {
		if (o->fd >= 0) close(o->fd);
		free(o->name);
		free(o);
		return 1;
	}
	if (close_method == NULL)
		close_method = mono_class_get_method_from_name(corlib_class("System.IO", "MonoIO"), "Close", 2);
	int error = 0;
	void *args[] = { &handle, &error };
	MonoObject *exc = NULL;
	return *(char *)mono_object_unbox(mono_runtime_invoke(close_method, NULL, args, &exc));
}

BOOL DeviceIoControl(void *device, int code, short *in, int in_size, void *out, int out_size, int *returned, void *overlapped)
{
	*returned = 0;
	return 1;
}

static int clamp(unsigned long long v) { return v > 0x7fffffff ? 0x7fffffff : (int)v; }

BOOL GetDiskFreeSpace(const char *root, int *sectors_per_cluster, int *bytes_per_sector, int *free_clusters, int *total_clusters)
{
	struct statvfs s;
	if (root == NULL || statvfs(root, &s) != 0) return 0;
	*bytes_per_sector = s.f_frsize < 512 ? (int)s.f_frsize : 512;
	*sectors_per_cluster = (int)(s.f_frsize / *bytes_per_sector);
	*free_clusters = clamp(s.f_bavail);
	*total_clusters = clamp(s.f_blocks);
	return 1;
}

BOOL GetDiskFreeSpaceEx(const char *dir, long long *free_to_caller, long long *total, long long *total_free)
{
	struct statvfs s;
	if (dir == NULL || statvfs(dir, &s) != 0) return 0;
	*free_to_caller = (long long)s.f_bavail * s.f_frsize;
	*total = (long long)s.f_blocks * s.f_frsize;
	*total_free = (long long)s.f_bfree * s.f_frsize;
	return 1;
}

int GetDriveType(const char *root)
{
	struct statfs s;
	if (root == NULL || statfs(root, &s) != 0) return 1;  /* DRIVE_NO_ROOT_DIR */
	switch ((unsigned)s.f_type) {
	case 0x6969: case 0xFF534D42: case 0xFE534D42: case 0x517B: return 4;  /* nfs, cifs, smb2, smb: DRIVE_REMOTE */
	case 0x9660: return 5;                                                  /* iso9660: DRIVE_CDROM */
	case 0x01021994: case 0x858458F6: return 6;                             /* tmpfs, ramfs: DRIVE_RAMDISK */
	default: return 3;                                                      /* DRIVE_FIXED */
	}
}

/* ---- advapi32, user32: shutdown ---- */

void *GetCurrentProcess(void) { return INVALID_HANDLE_VALUE; }

BOOL OpenProcessToken(void *process, int access, void **token)
{
	*token = new_object(-1, NULL, 0);
	return 1;
}

BOOL LookupPrivilegeValue(const char *system, const char *name, long long *luid)
{
	*luid = 19;  /* SE_SHUTDOWN_PRIVILEGE */
	return 1;
}

BOOL AdjustTokenPrivileges(void *token, BOOL disable_all, void *state, int length, void *previous, void *returned) { return 1; }

BOOL ExitWindowsEx(int flags, int reason)
{
	const char *log = getenv("ICP_SHUTDOWN_LOG");
	FILE *f = log && *log ? fopen(log, "a") : stderr;
	if (f == NULL) return 0;
	fprintf(f, "ExitWindowsEx flags=0x%x reason=0x%x (recorded, not shut down)\n", flags, reason);
	if (f != stderr) fclose(f);
	return 1;
}

/* ---- shell32: recycle bin, file operations ---- */

typedef struct { uint32_t cbSize; long long i64Size; long long i64NumItems; } SHQUERYRBINFO;

/* The trash's folder (files/ or info/) for the root, or 0 when the root has no bin here. */
static int trash_folder(const char *root, const char *sub, char *path, size_t size)
{
	const char *data = getenv("XDG_DATA_HOME"), *home = getenv("HOME");
	if (root && *root && strcmp(root, "/") != 0) return 0;
	if (data && *data) snprintf(path, size, "%s/Trash/%s", data, sub);
	else snprintf(path, size, "%s/.local/share/Trash/%s", home ? home : "", sub);
	return 1;
}

static long long trash_bytes;

static int add_size(const char *path, const struct stat *st, int type, struct FTW *ftw)
{
	if (type == FTW_F) trash_bytes += st->st_size;
	return 0;
}

int SHQueryRecycleBin(const char *root, SHQUERYRBINFO *info)
{
	char path[4096];
	DIR *d;
	struct dirent *e;
	info->i64Size = info->i64NumItems = 0;
	if (!trash_folder(root, "files", path, sizeof path) || (d = opendir(path)) == NULL) return 0;
	while ((e = readdir(d)) != NULL)
		if (strcmp(e->d_name, ".") && strcmp(e->d_name, "..")) info->i64NumItems++;
	closedir(d);
	trash_bytes = 0;
	nftw(path, add_size, 16, FTW_PHYS);
	info->i64Size = trash_bytes;
	return 0;
}

static int remove_entry(const char *path, const struct stat *st, int type, struct FTW *ftw)
{
	if (ftw->level > 0) remove(path);
	return 0;
}

int SHEmptyRecycleBin(void *hwnd, const char *root, int flags)
{
	char path[4096];
	if (trash_folder(root, "files", path, sizeof path)) nftw(path, remove_entry, 16, FTW_DEPTH | FTW_PHYS);
	if (trash_folder(root, "info", path, sizeof path)) nftw(path, remove_entry, 16, FTW_DEPTH | FTW_PHYS);
	return 0;
}

/* SHFileOperation comes as the W function: its lists of NUL-separated names, ending in an empty
   one, are UTF-16 (Mono keeps the NULs inside a string only in UTF-16). */
typedef struct {
	void *hwnd; uint32_t wFunc; const uint16_t *pFrom; const uint16_t *pTo;
	uint16_t fFlags; BOOL fAnyOperationsAborted; void *hNameMappings; const uint16_t *lpszProgressTitle;
} SHFILEOPSTRUCT;

/* Writes the first name of a UTF-16 list to out as UTF-8 and returns the list's next name. */
static const uint16_t *utf8_name(const uint16_t *list, char *out, size_t size)
{
	size_t length = 0;
	while (list[length]) length++;
	char *in = (char *)list;
	size_t in_left = length * 2, out_left = size - 1;
	iconv_t cd = iconv_open("UTF-8", "UTF-16LE");
	iconv(cd, &in, &in_left, &out, &out_left);
	iconv_close(cd);
	*out = 0;
	return list + length + 1;
}

static int copy_file(const char *from, const char *to)
{
	char buffer[65536];
	ssize_t n = 0;
	int in = open(from, O_RDONLY), out = in < 0 ? -1 : open(to, O_WRONLY | O_CREAT | O_TRUNC, 0644);
	while (out >= 0 && (n = read(in, buffer, sizeof buffer)) > 0)
		if (write(out, buffer, n) != n) { n = -1; break; }
	if (in >= 0) close(in);
	if (out >= 0) close(out);
	return out >= 0 && n == 0;
}

int SHFileOperation(SHFILEOPSTRUCT *op)
{
	const uint16_t *from = op->pFrom, *to = op->pTo;
	op->fAnyOperationsAborted = 0;
	if (op->wFunc != 2) return 1;  /* only FO_COPY */
	while (*from) {
		char source[4096], dest[4096], target[4096], dir[4096];
		struct stat st;
		from = utf8_name(from, source, sizeof source);
		/* FOF_MULTIDESTFILES: one target per source; otherwise one target for all. */
		const uint16_t *next_to = utf8_name(to, dest, sizeof dest);
		if (op->fFlags & 0x1) to = next_to;
		char *base = strrchr(source, '/') ? strrchr(source, '/') + 1 : source;
		if (stat(dest, &st) == 0 && S_ISDIR(st.st_mode)) snprintf(target, sizeof target, "%s/%s", dest, base);
		else snprintf(target, sizeof target, "%s", dest);
		/* FOF_RENAMEONCOLLISION: "Copy of x", "Copy (2) of x", ... beside x. */
		snprintf(dir, sizeof dir, "%s", target);
		char *name = strrchr(dir, '/') ? strrchr(dir, '/') + 1 : dir, *folder = name == dir ? "." : dir;
		if (name != dir) name[-1] = 0;
		for (int i = 1; (op->fFlags & 0x8) && stat(target, &st) == 0; i++)
			if (i == 1) snprintf(target, sizeof target, "%s/Copy of %s", folder, name);
			else snprintf(target, sizeof target, "%s/Copy (%d) of %s", folder, i, name);
		/* The target's folders are made (without asking: FOF_NOCONFIRMMKDIR). */
		snprintf(dir, sizeof dir, "%s", target);
		for (char *p = dir + 1; (p = strchr(p, '/')) != NULL; p++) { *p = 0; mkdir(dir, 0755); *p = '/'; }
		if (!copy_file(source, target)) return errno ? errno : 1;
	}
	return 0;
}

/* ---- wininet, advapi32: URL cache and credentials ---- */

/* Deletes every file directly in the folder named by the variable whose first line is name. */
static BOOL delete_by_first_line(const char *variable, const char *name)
{
	const char *folder = getenv(variable);
	char path[4096], *line = NULL;
	size_t capacity = 0;
	BOOL found = 0;
	DIR *d;
	struct dirent *e;
	if (folder == NULL || *folder == 0 || name == NULL || (d = opendir(folder)) == NULL) return 0;
	while ((e = readdir(d)) != NULL) {
		snprintf(path, sizeof path, "%s/%s", folder, e->d_name);
		struct stat st;
		FILE *f = stat(path, &st) == 0 && S_ISREG(st.st_mode) ? fopen(path, "r") : NULL;
		if (f == NULL) continue;
		ssize_t n = getline(&line, &capacity, f);
		fclose(f);
		if (n > 0 && line[n - 1] == '\n') line[--n] = 0;
		if (n >= 0 && strcmp(line, name) == 0 && unlink(path) == 0) found = 1;
	}
	closedir(d);
	free(line);
	return found;
}

BOOL DeleteUrlCacheEntry(const char *url) { return delete_by_first_line("ICP_URLCACHE", url); }

/* The leading members of INTERNET_CACHE_ENTRY_INFO, all that the program reads; the two strings
   follow it in the caller's buffer. */
typedef struct {
	unsigned int dwStructSize;
	char *lpszSourceUrlName, *lpszLocalFileName;
	unsigned int CacheEntryType, dwUseCount, dwHitRate, dwSizeLow, dwSizeHigh;
} CACHE_ENTRY;

struct url_enum { DIR *dir; char folder[4096]; };

/* The next entry of the URL-cache folder; a buffer too small gets the size needed and the entry
   is read again by the next call. */
static BOOL next_url_entry(struct url_enum *en, CACHE_ENTRY *entry, unsigned int *size)
{
	char path[4096], *line = NULL;
	size_t capacity = 0;
	struct dirent *e;
	long position = telldir(en->dir);
	BOOL found = 0;
	while (!found && (e = readdir(en->dir)) != NULL) {
		struct stat st;
		snprintf(path, sizeof path, "%s/%s", en->folder, e->d_name);
		FILE *f = stat(path, &st) == 0 && S_ISREG(st.st_mode) ? fopen(path, "r") : NULL;
		if (f == NULL) continue;
		ssize_t n = getline(&line, &capacity, f);
		fclose(f);
		if (n <= 0) continue;
		if (line[n - 1] == '\n') line[--n] = 0;
		size_t need = sizeof *entry + n + 1 + strlen(path) + 1;
		if (*size < need) {
			*size = need;
			seekdir(en->dir, position);
			break;
		}
		memset(entry, 0, sizeof *entry);
		entry->dwStructSize = sizeof *entry;
		entry->lpszSourceUrlName = strcpy((char *)(entry + 1), line);
		entry->lpszLocalFileName = strcpy(entry->lpszSourceUrlName + n + 1, path);
		entry->dwSizeLow = (unsigned int)st.st_size;
		entry->dwSizeHigh = (unsigned int)(st.st_size >> 32);
		found = 1;
	}
	free(line);
	return found;
}

BOOL FindCloseUrlCache(void *handle)
{
	struct url_enum *en = handle;
	closedir(en->dir);
	free(en);
	return 1;
}

void *FindFirstUrlCacheEntry(const char *pattern, CACHE_ENTRY *entry, unsigned int *size)
{
	const char *folder = getenv("ICP_URLCACHE");
	struct url_enum *en;
	DIR *d;
	if (folder == NULL || *folder == 0 || (d = opendir(folder)) == NULL) return NULL;
	en = calloc(1, sizeof *en);
	en->dir = d;
	snprintf(en->folder, sizeof en->folder, "%s", folder);
	if (next_url_entry(en, entry, size)) return en;
	FindCloseUrlCache(en);
	return NULL;
}

BOOL FindNextUrlCacheEntry(void *handle, CACHE_ENTRY *entry, unsigned int *size)
{
	return next_url_entry(handle, entry, size);
}

BOOL CredDelete(const char *target, int type, int flags)
{
	return type == 1 && delete_by_first_line("ICP_CREDENTIALS", target);
}
