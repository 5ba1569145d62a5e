/*
 * Stand-in for the Windows DLL functions (kernel32, shell32, user32, mpr) that the project's own code calls on
 * its job paths, so that code runs unchanged under Mono on Linux. Mono's <dllmap> entries in the calling
 * assemblies' .config files point the DLL names at this library (libwinapi_stub.so, built by WinApi.targets).
 *
 * - Strings: CharSet.Unicode arrives as UTF-16 (uint16_t, not wchar_t); CharSet.Ansi and CharSet.Auto arrive as
 *   UTF-8 (Mono on Linux treats Auto as Ansi). Paths may carry backslashes and a drive letter: both are turned
 *   into a Linux path.
 * - WIN32_FIND_DATA: every caller declares it CharSet.Auto, which Mono on Linux lays out with char[260]/char[14]
 *   UTF-8 names (320 bytes), so the A and W finders both fill that layout.
 * - Errors: Mono reads errno after a SetLastError call, so errno is set to the Windows error code.
 * - File search and folders work on the Linux file system; a junction is a symbolic link; a network connection
 *   maps \\server\share onto the folder <WNET_SHARE_ROOT>/server/share; there are no Win32 windows to find.
 */
#define _GNU_SOURCE
#include <dirent.h>
#include <errno.h>
#include <fnmatch.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/stat.h>
#include <sys/syscall.h>
#include <signal.h>
#include <unistd.h>

typedef int BOOL;
typedef uint16_t WCHAR;
#define INVALID_HANDLE ((void *)(intptr_t)-1)

#define ERROR_FILE_NOT_FOUND 2
#define ERROR_PATH_NOT_FOUND 3
#define ERROR_ACCESS_DENIED 5
#define ERROR_INVALID_HANDLE 6
#define ERROR_NO_MORE_FILES 18
#define ERROR_GEN_FAILURE 31
#define ERROR_INVALID_PARAMETER 87
#define ERROR_INSUFFICIENT_BUFFER 122
#define ERROR_DIR_NOT_EMPTY 145
#define ERROR_ALREADY_EXISTS 183
#define ERROR_DIRECTORY 267
#define ERROR_MR_MID_NOT_FOUND 317
#define ERROR_INVALID_WINDOW_HANDLE 1400
#define ERROR_NOT_A_REPARSE_POINT 4390
#define ERROR_REPARSE_TAG_MISMATCH 4394
#define ERROR_BAD_NET_NAME 67
#define ERROR_NO_NETWORK 1222
#define ERROR_NOT_CONNECTED 2250

#define IO_REPARSE_TAG_MOUNT_POINT 0xA0000003u
#define FSCTL_SET_REPARSE_POINT 0x900A4u
#define FSCTL_GET_REPARSE_POINT 0x900A8u
#define FSCTL_DELETE_REPARSE_POINT 0x900ACu

static int fail(int code) { errno = code; return 0; }

static int win_error(int e)
{
	switch (e) {
	case ENOENT: case ENOTDIR: case ELOOP: return ERROR_PATH_NOT_FOUND;
	case EACCES: case EPERM: return ERROR_ACCESS_DENIED;
	case EEXIST: return ERROR_ALREADY_EXISTS;
	case ENOTEMPTY: return ERROR_DIR_NOT_EMPTY;
	case ENAMETOOLONG: return 206;
	case EROFS: return 19;
	case ENOSPC: return 112;
	case EBUSY: return 32;
	case EINVAL: return ERROR_INVALID_PARAMETER;
	default: return ERROR_GEN_FAILURE;
	}
}

/* ---- strings and paths ---- */

static char *utf16_to_utf8(const WCHAR *s)
{
	size_t n = 0, o = 0;
	if (!s)
		return NULL;
	while (s[n])
		n++;
	char *r = malloc(n * 3 + 1);
	for (size_t i = 0; i < n; i++) {
		uint32_t c = s[i];
		if (c >= 0xD800 && c < 0xDC00 && s[i + 1] >= 0xDC00 && s[i + 1] < 0xE000)
			c = 0x10000 + ((c - 0xD800) << 10) + (s[++i] - 0xDC00);
		if (c < 0x80) r[o++] = c;
		else if (c < 0x800) { r[o++] = 0xC0 | c >> 6; r[o++] = 0x80 | (c & 0x3F); }
		else if (c < 0x10000) { r[o++] = 0xE0 | c >> 12; r[o++] = 0x80 | (c >> 6 & 0x3F); r[o++] = 0x80 | (c & 0x3F); }
		else { r[o++] = 0xF0 | c >> 18; r[o++] = 0x80 | (c >> 12 & 0x3F); r[o++] = 0x80 | (c >> 6 & 0x3F); r[o++] = 0x80 | (c & 0x3F); }
	}
	r[o] = 0;
	return r;
}

/* Writes s as UTF-16 into out (cap units including the terminator); returns the units written without it. */
static size_t utf8_to_utf16(const char *s, WCHAR *out, size_t cap)
{
	size_t o = 0;
	const unsigned char *p = (const unsigned char *)s;
	while (*p && cap) {
		uint32_t c = *p++;
		int more = c >= 0xF0 ? 3 : c >= 0xE0 ? 2 : c >= 0xC0 ? 1 : 0;
		c &= more ? 0x3F >> more : 0x7F;
		while (more-- && (*p & 0xC0) == 0x80)
			c = c << 6 | (*p++ & 0x3F);
		size_t need = c >= 0x10000 ? 2 : 1;
		if (o + need >= cap)
			break;
		if (need == 2) { c -= 0x10000; out[o++] = 0xD800 + (c >> 10); out[o++] = 0xDC00 + (c & 0x3FF); }
		else out[o++] = c;
	}
	if (cap)
		out[o] = 0;
	return o;
}

/* Copies s into a fixed char field of size cap, cut at a character boundary. */
static void copy_utf8(char *dst, const char *s, size_t cap)
{
	size_t n = strlen(s);
	if (n >= cap) {
		n = cap - 1;
		while (n && ((unsigned char)s[n] & 0xC0) == 0x80)
			n--;
	}
	memcpy(dst, s, n);
	memset(dst + n, 0, cap - n);
}

/* "C:\work\a.txt" -> "/work/a.txt", "\\?\C:\x" -> "/x"; takes ownership of p. */
static char *native_path(char *p)
{
	if (!p)
		return NULL;
	char *s = p;
	if (!strncmp(s, "\\\\?\\", 4) || !strncmp(s, "\\??\\", 4))
		s += 4;
	if (((s[0] | 0x20) >= 'a' && (s[0] | 0x20) <= 'z') && s[1] == ':' && (s[2] == '\\' || s[2] == '/'))
		s += 2;
	memmove(p, s, strlen(s) + 1);
	for (char *c = p; *c; c++)
		if (*c == '\\')
			*c = '/';
	return p;
}

static char *wpath(const WCHAR *s) { return native_path(utf16_to_utf8(s)); }
static char *apath(const char *s) { return s ? native_path(strdup(s)) : NULL; }

/* ---- handles ---- */

enum { H_FIND = 0x46494e44, H_FILE = 0x46494c45, H_PROCESS = 0x50524f43 };

typedef struct {
	int kind;
	char *path;          /* H_FIND: folder searched; H_FILE: file opened */
	struct dirent **names;
	int count, next;
	pid_t pid;           /* H_PROCESS */
} handle_t;

static handle_t *new_handle(int kind)
{
	handle_t *h = calloc(1, sizeof *h);
	h->kind = kind;
	return h;
}

static handle_t *get_handle(void *p, int kind)
{
	handle_t *h = p;
	return p && p != INVALID_HANDLE && h->kind == kind ? h : NULL;
}

static void free_handle(handle_t *h)
{
	for (int i = 0; i < h->count; i++)
		free(h->names[i]);
	free(h->names);
	free(h->path);
	h->kind = 0;
	free(h);
}

/* ---- kernel32: file search ---- */

typedef struct {
	uint32_t attributes;
	uint32_t creation_lo, creation_hi, access_lo, access_hi, write_lo, write_hi;
	uint32_t size_hi, size_lo;
	uint32_t reserved0, reserved1;
	char name[260];
	char alternate[14];
} find_data_t;

static uint64_t filetime(struct timespec t)
{
	return ((uint64_t)t.tv_sec + 11644473600ull) * 10000000ull + t.tv_nsec / 100;
}

/* The attributes Mono itself gives the same entry (File.GetAttributes). */
static uint32_t attributes(const char *path, const char *name, const struct stat *st, const struct stat *lst)
{
	uint32_t a;
	if (S_ISDIR(st->st_mode))
		a = 0x10 | (st->st_mode & S_IWUSR ? 0 : 0x1);
	else
		a = access(path, W_OK) == 0 ? 0x80 : 0x1;
	if (name[0] == '.' && strcmp(name, ".") && strcmp(name, ".."))
		a |= 0x2;
	if (S_ISLNK(lst->st_mode))
		a |= 0x400;
	return a;
}

/* Fills fd from the next entry that still exists; false at the end. */
static int fill_next(handle_t *h, find_data_t *fd)
{
	while (h->next < h->count) {
		const char *name = h->names[h->next++]->d_name;
		char *full = malloc(strlen(h->path) + strlen(name) + 2);
		struct stat st, lst;
		strcat(strcat(strcpy(full, h->path), "/"), name);
		int ok = lstat(full, &lst) == 0;
		if (ok && stat(full, &st) != 0)
			st = lst;
		if (ok) {
			memset(fd, 0, sizeof *fd);
			fd->attributes = attributes(full, name, &st, &lst);
			uint64_t c = filetime(st.st_atim.tv_sec < st.st_ctim.tv_sec ? st.st_atim : st.st_ctim);
			uint64_t a = filetime(st.st_atim), w = filetime(st.st_mtim);
			uint64_t size = S_ISDIR(st.st_mode) ? 0 : (uint64_t)st.st_size;
			fd->creation_lo = (uint32_t)c; fd->creation_hi = c >> 32;
			fd->access_lo = (uint32_t)a; fd->access_hi = a >> 32;
			fd->write_lo = (uint32_t)w; fd->write_hi = w >> 32;
			fd->size_lo = (uint32_t)size; fd->size_hi = size >> 32;
			fd->reserved0 = S_ISLNK(lst.st_mode) ? IO_REPARSE_TAG_MOUNT_POINT : 0;
			copy_utf8(fd->name, name, sizeof fd->name);
		}
		free(full);
		if (ok)
			return 1;
	}
	return 0;
}

static __thread const char *find_pattern;   /* scandir filters in the calling thread */

static int match_pattern(const struct dirent *e)
{
	return fnmatch(find_pattern, e->d_name, FNM_CASEFOLD) == 0;
}

/* "." and ".." first, then names without regard to case, as NTFS lists them. */
static int compare_names(const struct dirent **a, const struct dirent **b)
{
	int da = !strcmp((*a)->d_name, ".") ? 0 : !strcmp((*a)->d_name, "..") ? 1 : 2;
	int db = !strcmp((*b)->d_name, ".") ? 0 : !strcmp((*b)->d_name, "..") ? 1 : 2;
	if (da != db || da < 2)
		return da - db;
	int c = strcasecmp((*a)->d_name, (*b)->d_name);
	return c ? c : strcmp((*a)->d_name, (*b)->d_name);
}

static void *find_first(char *path, find_data_t *fd)
{
	if (!path)
		return fail(ERROR_INVALID_PARAMETER), INVALID_HANDLE;
	char *slash = strrchr(path, '/');
	const char *pattern = slash ? slash + 1 : path;
	handle_t *h = new_handle(H_FIND);
	h->path = strdup(slash == path ? "/" : slash ? (*slash = 0, path) : ".");
	/* "*.*" means every name on Windows, with or without a dot. */
	find_pattern = strcmp(pattern, "*.*") ? pattern : "*";
	h->count = scandir(h->path, &h->names, match_pattern, compare_names);
	free(path);
	if (h->count < 0) {
		int e = errno;
		h->count = 0;
		free_handle(h);
		return fail(e == ENOTDIR ? ERROR_DIRECTORY : win_error(e)), INVALID_HANDLE;
	}
	if (!fill_next(h, fd)) {
		free_handle(h);
		return fail(ERROR_FILE_NOT_FOUND), INVALID_HANDLE;
	}
	errno = 0;
	return h;
}

void *FindFirstFileW(const WCHAR *name, find_data_t *fd) { return find_first(wpath(name), fd); }
void *FindFirstFileA(const char *name, find_data_t *fd) { return find_first(apath(name), fd); }

BOOL FindNextFileW(void *handle, find_data_t *fd)
{
	handle_t *h = get_handle(handle, H_FIND);
	if (!h)
		return fail(ERROR_INVALID_HANDLE);
	if (!fill_next(h, fd))
		return fail(ERROR_NO_MORE_FILES);
	errno = 0;
	return 1;
}

BOOL FindNextFileA(void *handle, find_data_t *fd) { return FindNextFileW(handle, fd); }

BOOL FindClose(void *handle)
{
	handle_t *h = get_handle(handle, H_FIND);
	if (!h)
		return fail(ERROR_INVALID_HANDLE);
	free_handle(h);
	errno = 0;
	return 1;
}

/* ---- kernel32: folders ---- */

BOOL CreateDirectoryW(const WCHAR *name, void *security)
{
	char *p = wpath(name);
	int r = p && mkdir(p, 0777) == 0, e = errno;
	free(p);
	return r ? (errno = 0, 1) : fail(p ? win_error(e) : ERROR_INVALID_PARAMETER);
}

BOOL RemoveDirectoryW(const WCHAR *name)
{
	char *p = wpath(name);
	int r = p && rmdir(p) == 0, e = errno;
	free(p);
	if (r)
		return errno = 0, 1;
	return fail(e == EEXIST ? ERROR_DIR_NOT_EMPTY : e == ENOTDIR ? ERROR_DIRECTORY : e == ENOENT ? ERROR_FILE_NOT_FOUND : win_error(e));
}

/* ---- kernel32: error texts ---- */

static const struct { int code; const char *en, *ja; } messages[] = {
	{ 2, "The system cannot find the file specified.", "指定されたファイルが見つかりません。" },
	{ 3, "The system cannot find the path specified.", "指定されたパスが見つかりません。" },
	{ 5, "Access is denied.", "アクセスが拒否されました。" },
	{ 6, "The handle is invalid.", "ハンドルが無効です。" },
	{ 18, "There are no more files.", "これ以上ファイルがありません。" },
	{ 19, "The media is write protected.", "メディアは書き込み禁止になっています。" },
	{ 31, "A device attached to the system is not functioning.", "システムに接続されたデバイスが機能していません。" },
	{ 32, "The process cannot access the file because it is being used by another process.", "プロセスはファイルにアクセスできません。別のプロセスが使用中です。" },
	{ 87, "The parameter is incorrect.", "パラメーターが間違っています。" },
	{ 112, "There is not enough space on the disk.", "ディスクに十分な空き領域がありません。" },
	{ 145, "The directory is not empty.", "ディレクトリが空ではありません。" },
	{ 183, "Cannot create a file when that file already exists.", "既に存在するファイルを作成することはできません。" },
	{ 206, "The filename or extension is too long.", "ファイル名または拡張子が長すぎます。" },
	{ 267, "The directory name is invalid.", "ディレクトリ名が無効です。" },
	{ 4390, "The file or directory is not a reparse point.", "ファイルまたはディレクトリは、再解析ポイントではありません。" },
};

/* The user's language, as Windows answers in the UI language: Japanese when the locale says so. */
static int japanese(void)
{
	const char *vars[] = { "LC_ALL", "LC_MESSAGES", "LANG" };
	for (int i = 0; i < 3; i++) {
		const char *v = getenv(vars[i]);
		if (v && *v)
			return !strncmp(v, "ja", 2);
	}
	return 0;
}

static const char *system_message(int flags, int code)
{
	if (!(flags & 0x1000) || (flags & 0x100))   /* FROM_SYSTEM only; ALLOCATE_BUFFER is not used by the callers */
		return NULL;
	for (size_t i = 0; i < sizeof messages / sizeof *messages; i++)
		if (messages[i].code == code)
			return japanese() ? messages[i].ja : messages[i].en;
	return NULL;
}

int FormatMessageW(int flags, void *source, int code, int language, WCHAR *buffer, int size, void *arguments)
{
	const char *m = system_message(flags, code);
	WCHAR tmp[512];
	if (!m)
		return fail(ERROR_MR_MID_NOT_FOUND);
	size_t n = utf8_to_utf16(m, tmp, 510);
	tmp[n++] = '\r'; tmp[n++] = '\n';
	if (!buffer || (size_t)size <= n)
		return fail(ERROR_INSUFFICIENT_BUFFER);
	memcpy(buffer, tmp, n * sizeof *tmp);
	buffer[n] = 0;
	errno = 0;
	return (int)n;
}

int FormatMessageA(int flags, void *source, int code, int language, char *buffer, int size, void *arguments)
{
	const char *m = system_message(flags, code);
	if (!m)
		return fail(ERROR_MR_MID_NOT_FOUND);
	size_t n = strlen(m) + 2;
	if (!buffer || (size_t)size <= n)
		return fail(ERROR_INSUFFICIENT_BUFFER);
	strcat(strcpy(buffer, m), "\r\n");
	errno = 0;
	return (int)n;
}

/* ---- kernel32: junctions (a junction is a symbolic link) ---- */

void *CreateFileW(const WCHAR *name, uint32_t access, uint32_t share, void *security, uint32_t disposition,
                  uint32_t flags, void *template_file)
{
	struct stat st;
	char *p = wpath(name);
	if (!p)
		return fail(ERROR_INVALID_PARAMETER), INVALID_HANDLE;
	if (disposition != 3 /* OPEN_EXISTING, the only one the callers use */ || lstat(p, &st) != 0) {
		int e = errno;
		free(p);
		return fail(disposition != 3 ? ERROR_INVALID_PARAMETER : e == ENOENT ? ERROR_FILE_NOT_FOUND : win_error(e)), INVALID_HANDLE;
	}
	handle_t *h = new_handle(H_FILE);
	h->path = p;
	errno = 0;
	return h;
}

/* REPARSE_DATA_BUFFER of a mount point: tag, data length, reserved, then the offsets and lengths (bytes) of the
 * substitute name ("\??\" + target) and the print name inside the path buffer that starts at byte 16. */
static int read_reparse_point(const char *path, unsigned char *out, int size, int *returned)
{
	struct stat st;
	char target[4096];
	if (lstat(path, &st) != 0 || !S_ISLNK(st.st_mode))
		return fail(ERROR_NOT_A_REPARSE_POINT);
	ssize_t n = readlink(path, target, sizeof target - 1);
	if (n < 0)
		return fail(win_error(errno));
	target[n] = 0;
	if (target[0] != '/') {   /* a junction always holds an absolute path */
		char full[8192];
		const char *slash = strrchr(path, '/');
		snprintf(full, sizeof full, "%.*s/%s", slash ? (int)(slash - path) : 1, slash ? path : ".", target);
		if (!realpath(full, target))
			memcpy(target, full, sizeof target), target[sizeof target - 1] = 0;
	}
	WCHAR name[4096];
	size_t len = utf8_to_utf16(target, name, 4096);
	size_t total = 16 + (len + 4) * 2 + 2 + len * 2 + 2;
	if (!out || (size_t)size < total)
		return fail(ERROR_INSUFFICIENT_BUFFER);
	memset(out, 0, total);
	uint32_t tag = IO_REPARSE_TAG_MOUNT_POINT;
	uint16_t head[6] = { (uint16_t)(total - 8), 0, 0, (uint16_t)((len + 4) * 2), (uint16_t)((len + 5) * 2), (uint16_t)(len * 2) };
	memcpy(out, &tag, 4);
	memcpy(out + 4, head, sizeof head);
	WCHAR *buf = (WCHAR *)(out + 16);
	buf[0] = '\\'; buf[1] = '?'; buf[2] = '?'; buf[3] = '\\';
	memcpy(buf + 4, name, len * 2);
	memcpy(buf + len + 5, name, len * 2);
	*returned = (int)total;
	return 1;
}

/* Setting a mount point on an empty folder turns the folder into a link to the target. */
static int set_reparse_point(const char *path, const unsigned char *in, int size)
{
	uint32_t tag;
	uint16_t off, len;
	if (!in || size < 16)
		return fail(ERROR_INVALID_PARAMETER);
	memcpy(&tag, in, 4);
	memcpy(&off, in + 8, 2);
	memcpy(&len, in + 10, 2);
	if (tag != IO_REPARSE_TAG_MOUNT_POINT || 16 + off + len > size)
		return fail(ERROR_INVALID_PARAMETER);
	WCHAR *name = calloc(len / 2 + 1, sizeof *name);
	memcpy(name, in + 16 + off, len);
	char *target = wpath(name);
	free(name);
	if (rmdir(path) != 0) {
		int e = errno;
		free(target);
		return fail(e == ENOTEMPTY || e == EEXIST ? ERROR_DIR_NOT_EMPTY : e == ENOTDIR ? ERROR_DIRECTORY : win_error(e));
	}
	int r = symlink(target, path), e = errno;
	free(target);
	if (r != 0) {
		mkdir(path, 0777);
		return fail(win_error(e));
	}
	return 1;
}

/* Deleting the mount point leaves an ordinary empty folder in place of the link. */
static int delete_reparse_point(const char *path, const unsigned char *in, int size)
{
	struct stat st;
	uint32_t tag = 0;
	if (in && size >= 4)
		memcpy(&tag, in, 4);
	if (lstat(path, &st) != 0 || !S_ISLNK(st.st_mode))
		return fail(ERROR_NOT_A_REPARSE_POINT);
	if (tag != IO_REPARSE_TAG_MOUNT_POINT)
		return fail(ERROR_REPARSE_TAG_MISMATCH);
	if (unlink(path) != 0 || mkdir(path, 0777) != 0)
		return fail(win_error(errno));
	return 1;
}

BOOL DeviceIoControl(void *device, uint32_t code, void *in, int in_size, void *out, int out_size, int *returned,
                     void *overlapped)
{
	handle_t *h = get_handle(device, H_FILE);
	int dummy, r;
	if (!returned)
		returned = &dummy;
	*returned = 0;
	if (!h)
		return fail(ERROR_INVALID_HANDLE);
	switch (code) {
	case FSCTL_GET_REPARSE_POINT: r = read_reparse_point(h->path, out, out_size, returned); break;
	case FSCTL_SET_REPARSE_POINT: r = set_reparse_point(h->path, in, in_size); break;
	case FSCTL_DELETE_REPARSE_POINT: r = delete_reparse_point(h->path, in, in_size); break;
	default: return fail(1 /* ERROR_INVALID_FUNCTION */);
	}
	if (r)
		errno = 0;
	return r;
}

/* ---- kernel32: processes ---- */

void *OpenProcess(uint32_t access, BOOL inherit, uint32_t pid)
{
	if (pid == 0 || (kill((pid_t)pid, 0) != 0 && errno != EPERM))
		return fail(ERROR_INVALID_PARAMETER), NULL;
	handle_t *h = new_handle(H_PROCESS);
	h->pid = (pid_t)pid;
	errno = 0;
	return h;
}

/* The program file of the process; fails once the process has ended. */
BOOL QueryFullProcessImageNameW(void *process, uint32_t flags, WCHAR *name, int *size)
{
	handle_t *h = get_handle(process, H_PROCESS);
	char link[64], exe[4096];
	if (!h || !size)
		return fail(ERROR_INVALID_HANDLE);
	snprintf(link, sizeof link, "/proc/%d/exe", (int)h->pid);
	ssize_t n = readlink(link, exe, sizeof exe - 1);
	if (n < 0)
		return fail(ERROR_GEN_FAILURE);
	exe[n] = 0;
	WCHAR tmp[4096];
	size_t len = utf8_to_utf16(exe, tmp, 4096);
	if (!name || (size_t)*size <= len)
		return fail(ERROR_INSUFFICIENT_BUFFER);
	memcpy(name, tmp, (len + 1) * sizeof *tmp);
	*size = (int)len;
	errno = 0;
	return 1;
}

BOOL CloseHandle(void *handle)
{
	handle_t *h = get_handle(handle, H_FILE);
	if (!h)
		h = get_handle(handle, H_PROCESS);
	if (!h)
		return fail(ERROR_INVALID_HANDLE);
	free_handle(h);
	errno = 0;
	return 1;
}

intptr_t GetCurrentThreadId(void) { return (intptr_t)syscall(SYS_gettid); }

/* ---- shell32 ---- */

typedef struct {
	void *icon;
	int icon_index;
	uint32_t attributes;
	WCHAR display_name[260];
	WCHAR type_name[80];
} shfileinfo_t;

/* Display name and type name as Windows gives them for a type no program has registered: "TXT ファイル". */
void *SHGetFileInfoW(const WCHAR *name, uint32_t file_attributes, shfileinfo_t *info, uint32_t size, uint32_t flags)
{
	struct stat st;
	char *p = wpath(name);
	int ja = japanese();
	if (!p || !info || size < sizeof *info || (!(flags & 0x10 /* USEFILEATTRIBUTES */) && stat(p, &st) != 0)) {
		free(p);
		return NULL;
	}
	int folder = flags & 0x10 ? (file_attributes & 0x10) != 0 : S_ISDIR(st.st_mode);
	const char *slash = strrchr(p, '/'), *base = slash && slash[1] ? slash + 1 : p;
	memset(info, 0, sizeof *info);
	if (flags & 0x200)   /* SHGFI_DISPLAYNAME */
		utf8_to_utf16(base, info->display_name, 260);
	if (flags & 0x400) { /* SHGFI_TYPENAME */
		char type[256];
		const char *dot = strrchr(base, '.');
		if (folder)
			strcpy(type, ja ? "ファイル フォルダー" : "File folder");
		else if (dot && dot != base && dot[1]) {
			snprintf(type, sizeof type, ja ? "%s ファイル" : "%s File", dot + 1);
			for (char *c = type; *c && *c != ' '; c++)
				if (*c >= 'a' && *c <= 'z')
					*c -= 32;
		} else
			strcpy(type, ja ? "ファイル" : "File");
		utf8_to_utf16(type, info->type_name, 80);
	}
	free(p);
	return (void *)1;   /* no icon is made (SHGFI_ICON leaves hIcon empty) */
}

/* ---- user32: no Win32 windows exist here; Mono's own windows are X11 windows ---- */

int FindWindowA(const char *class_name, const char *window_name) { errno = 0; return 0; }

BOOL EnumWindows(void *callback, intptr_t param) { errno = 0; return 1; }

typedef struct { int left, top, right, bottom; } rect_t;

BOOL GetWindowRect(intptr_t window, rect_t *rect)
{
	if (!window || !rect)
		return fail(ERROR_INVALID_WINDOW_HANDLE);
	memset(rect, 0, sizeof *rect);
	errno = 0;
	return 1;
}

intptr_t GetWindowLongA(intptr_t window, int index)
{
	if (!window)
		return fail(ERROR_INVALID_WINDOW_HANDLE);
	errno = 0;
	return 0;
}

/* A hook handle is handed out; no Win32 window events happen, so the hook procedure is never called. */
intptr_t SetWindowsHookExA(int id, void *procedure, intptr_t instance, intptr_t thread)
{
	static intptr_t last;
	errno = 0;
	return procedure ? ++last : fail(ERROR_INVALID_PARAMETER);
}

/* ---- mpr: \\server\share is the folder <WNET_SHARE_ROOT>/server/share ---- */

typedef struct {
	int scope, type, display_type, usage;
	WCHAR *local_name, *remote_name, *comment, *provider;
} netresource_t;

#define MAX_CONNECTIONS 64
static char *connections[MAX_CONNECTIONS];

static char *share_name(const WCHAR *remote)
{
	char *r = utf16_to_utf8(remote);
	if (r)
		for (char *c = r; *c; c++)
			if (*c == '/')
				*c = '\\';
	return r;
}

int WNetAddConnection2W(netresource_t *resource, const WCHAR *password, const WCHAR *user, int flags)
{
	const char *root = getenv("WNET_SHARE_ROOT");
	char *name = resource ? share_name(resource->remote_name) : NULL;
	struct stat st;
	if (!root || !*root) {
		free(name);
		return ERROR_NO_NETWORK;
	}
	if (!name || strncmp(name, "\\\\", 2) || !name[2] || !strchr(name + 2, '\\')) {
		free(name);
		return ERROR_BAD_NET_NAME;
	}
	char *folder = malloc(strlen(root) + strlen(name) + 2);
	strcat(strcpy(folder, root), "/");
	strcat(folder, name + 2);
	native_path(folder);
	int exists = stat(folder, &st) == 0 && S_ISDIR(st.st_mode);
	free(folder);
	if (!exists) {
		free(name);
		return ERROR_BAD_NET_NAME;
	}
	int free_slot = -1;
	for (int i = 0; i < MAX_CONNECTIONS; i++) {
		if (connections[i] && !strcasecmp(connections[i], name)) {
			free(name);
			return 0;
		}
		if (!connections[i] && free_slot < 0)
			free_slot = i;
	}
	if (free_slot < 0) {
		free(name);
		return 8 /* ERROR_NOT_ENOUGH_MEMORY */;
	}
	connections[free_slot] = name;
	return 0;
}

int WNetCancelConnection2W(const WCHAR *remote, int flags, BOOL force)
{
	char *name = share_name(remote);
	int r = ERROR_NOT_CONNECTED;
	for (int i = 0; name && i < MAX_CONNECTIONS; i++)
		if (connections[i] && !strcasecmp(connections[i], name)) {
			free(connections[i]);
			connections[i] = NULL;
			r = 0;
		}
	free(name);
	return r;
}
