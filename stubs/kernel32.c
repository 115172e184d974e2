/*
 * STAND-IN for kernel32.dll's GetVolumeInformation and GetDriveType, which Win32Wrapper calls. Mono resolves
 * kernel32.dll inside its own process, so this library, loaded with LD_PRELOAD, gives the two entry points
 * under their ANSI names, GetVolumeInformationA and GetDriveTypeA, as kernel32 exports them, answered from
 * this machine's file systems: statvfs/statfs and the mount table. The build makes it with gcc
 * into bin/libkernel32.so.
 */
#include <limits.h>
#include <mntent.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <dirent.h>
#include <sys/statvfs.h>
#include <sys/vfs.h>

#define DRIVE_NO_ROOT_DIR 1
#define DRIVE_REMOVABLE 2
#define DRIVE_FIXED 3
#define DRIVE_REMOTE 4
#define DRIVE_CDROM 5
#define DRIVE_RAMDISK 6

#define FILE_CASE_SENSITIVE_SEARCH 0x1
#define FILE_CASE_PRESERVED_NAMES 0x2
#define FILE_READ_ONLY_VOLUME 0x80000

/* The mount that holds path: the longest mount point that is a prefix of its real path. */
static int montaggio(const char *path, char *dispositivo, size_t ld, char *tipo, size_t lt)
{
    char reale[PATH_MAX];
    size_t migliore = 0;
    int trovato = 0;
    if (realpath(path, reale) == NULL) return 0;
    FILE *f = setmntent("/proc/mounts", "r");
    if (f == NULL) return 0;
    struct mntent *m;
    while ((m = getmntent(f)) != NULL) {
        size_t n = strlen(m->mnt_dir);
        int prefisso = strcmp(m->mnt_dir, "/") == 0 ||
                       (strncmp(reale, m->mnt_dir, n) == 0 && (reale[n] == '/' || reale[n] == '\0'));
        if (prefisso && n >= migliore) {
            migliore = n;
            snprintf(dispositivo, ld, "%s", m->mnt_fsname);
            snprintf(tipo, lt, "%s", m->mnt_type);
            trovato = 1;
        }
    }
    endmntent(f);
    return trovato;
}

/* The volume's label from /dev/disk/by-label, else the device's name. */
static void etichetta(const char *dispositivo, char *nome, size_t ln)
{
    char reale[PATH_MAX], voce[PATH_MAX], bersaglio[PATH_MAX];
    const char *barra = strrchr(dispositivo, '/');
    snprintf(nome, ln, "%s", barra ? barra + 1 : dispositivo);
    if (realpath(dispositivo, reale) == NULL) return;
    DIR *d = opendir("/dev/disk/by-label");
    if (d == NULL) return;
    struct dirent *e;
    while ((e = readdir(d)) != NULL) {
        snprintf(voce, sizeof voce, "/dev/disk/by-label/%s", e->d_name);
        if (e->d_name[0] != '.' && realpath(voce, bersaglio) && strcmp(bersaglio, reale) == 0) {
            snprintf(nome, ln, "%s", e->d_name);
            break;
        }
    }
    closedir(d);
}

int GetVolumeInformationA(const char *lpRootPathName, char *lpVolumeNameBuffer, int nVolumeNameSize,
                         unsigned int *lpVolumeSerialNumber, unsigned int *lpMaximumComponentLength,
                         unsigned int *lpFileSystemFlags, char *lpFileSystemNameBuffer, int nFileSystemNameSize)
{
    struct statvfs sv;
    struct statfs sf;
    char dispositivo[PATH_MAX], tipo[256], nome[256];
    if (lpRootPathName == NULL || statvfs(lpRootPathName, &sv) != 0 || statfs(lpRootPathName, &sf) != 0) return 0;
    if (!montaggio(lpRootPathName, dispositivo, sizeof dispositivo, tipo, sizeof tipo)) return 0;
    etichetta(dispositivo, nome, sizeof nome);
    if (lpVolumeNameBuffer && nVolumeNameSize > 0) snprintf(lpVolumeNameBuffer, nVolumeNameSize, "%s", nome);
    if (lpFileSystemNameBuffer && nFileSystemNameSize > 0) snprintf(lpFileSystemNameBuffer, nFileSystemNameSize, "%s", tipo);
    if (lpVolumeSerialNumber) {
        int id[2];
        memcpy(id, &sf.f_fsid, sizeof id);
        *lpVolumeSerialNumber = (unsigned int)id[0] ^ (unsigned int)id[1];
    }
    if (lpMaximumComponentLength) *lpMaximumComponentLength = (unsigned int)sv.f_namemax;
    if (lpFileSystemFlags)
        *lpFileSystemFlags = FILE_CASE_SENSITIVE_SEARCH | FILE_CASE_PRESERVED_NAMES |
                             ((sv.f_flag & ST_RDONLY) ? FILE_READ_ONLY_VOLUME : 0);
    return 1;
}

/* 1 when the block device (or the disk that holds the partition) says it is removable. */
static int rimovibile(const char *dispositivo)
{
    char percorso[PATH_MAX], reale[PATH_MAX];
    const char *barra = strrchr(dispositivo, '/');
    if (strncmp(dispositivo, "/dev/", 5) != 0 || barra == NULL) return 0;
    snprintf(percorso, sizeof percorso, "/sys/class/block/%s", barra + 1);
    if (realpath(percorso, reale) == NULL) return 0;
    for (int livello = 0; livello < 2; livello++) {
        snprintf(percorso, sizeof percorso, "%s/removable", reale);
        FILE *f = fopen(percorso, "r");
        if (f != NULL) {
            int c = fgetc(f);
            fclose(f);
            return c == '1';
        }
        char *fine = strrchr(reale, '/');
        if (fine == NULL) return 0;
        *fine = '\0';
    }
    return 0;
}

unsigned int GetDriveTypeA(const char *lpRootPathName)
{
    struct statvfs sv;
    char dispositivo[PATH_MAX], tipo[256];
    if (lpRootPathName == NULL || statvfs(lpRootPathName, &sv) != 0) return DRIVE_NO_ROOT_DIR;
    if (!montaggio(lpRootPathName, dispositivo, sizeof dispositivo, tipo, sizeof tipo)) return DRIVE_NO_ROOT_DIR;
    if (strncmp(tipo, "nfs", 3) == 0 || strcmp(tipo, "cifs") == 0 || strncmp(tipo, "smb", 3) == 0 || strstr(tipo, "sshfs"))
        return DRIVE_REMOTE;
    if (strcmp(tipo, "iso9660") == 0 || strcmp(tipo, "udf") == 0) return DRIVE_CDROM;
    if (strcmp(tipo, "tmpfs") == 0 || strcmp(tipo, "ramfs") == 0) return DRIVE_RAMDISK;
    if (rimovibile(dispositivo)) return DRIVE_REMOVABLE;
    return DRIVE_FIXED;
}
