/*
 * WinApi.c : remplace sous Mono les DLL Windows « kernel32 », « user32 » et « shell32.dll »
 * appelées par les Declare de SyncMX (clsModule, clsFileCopy, clsInteraction).
 * Mono charge libWinApi.so à leur place grâce aux dllmap de App.config (SyncMX.exe.config).
 * Chaînes Ansi = UTF-8 sous Mono ; SHFileOperation est Unicode (UTF-16).
 * Compilation : gcc -shared -fPIC -O2 -o libWinApi.so WinApi.c -ldl
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <fcntl.h>
#include <limits.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/stat.h>
#include <unistd.h>

/* ===== Outils ===== */

/* Copie un chemin Windows en remplaçant « \ » par « / » (à libérer) */
static char *CheminUnix(const char *VpChemin)
{
    char *VlRes = strdup(VpChemin), *VlP;
    for (VlP = VlRes; *VlP; VlP++)
        if (*VlP == '\\') *VlP = '/';
    return VlRes;
}

/* Copie VpTexte dans le tampon de l'appelant (VpTaille octets au plus, NUL compris),
   sans couper un caractère UTF-8 ; renvoie la longueur copiée */
static int Copier(char *VpTampon, int VpTaille, const char *VpTexte, size_t VpLong)
{
    if (VpTaille <= 0) return 0;
    if (VpLong > (size_t)VpTaille - 1) {
        VpLong = VpTaille - 1;
        while (VpLong > 0 && ((unsigned char)VpTexte[VpLong] & 0xC0) == 0x80) VpLong--;
    }
    memcpy(VpTampon, VpTexte, VpLong);
    VpTampon[VpLong] = 0;
    return (int)VpLong;
}

/* ===== kernel32 : fichiers INI ===== */

/* Lit tout le fichier (texte vide s'il n'existe pas) */
static char *Charger(const char *VpChemin)
{
    FILE *VlF = fopen(VpChemin, "rb");
    char *VlTexte;
    long VlN;
    if (!VlF) return calloc(1, 1);
    fseek(VlF, 0, SEEK_END);
    VlN = ftell(VlF);
    rewind(VlF);
    VlTexte = malloc(VlN + 1);
    VlN = fread(VlTexte, 1, VlN, VlF);
    VlTexte[VlN] = 0;
    fclose(VlF);
    return VlTexte;
}

/* Détache la ligne suivante (sans \r\n) et avance *VpTexte */
static char *Ligne(char **VpTexte)
{
    char *VlL = *VpTexte, *VlFin = strchr(VlL, '\n');
    size_t VlN;
    if (VlFin) { *VlFin = 0; *VpTexte = VlFin + 1; } else *VpTexte = VlL + strlen(VlL);
    VlN = strlen(VlL);
    if (VlN && VlL[VlN - 1] == '\r') VlL[VlN - 1] = 0;
    return VlL;
}

/* Compare (sans la casse, comme Windows) un nom de longueur VpN avec VpNom */
static int Meme(const char *VpDebut, size_t VpN, const char *VpNom)
{
    return strlen(VpNom) == VpN && !strncasecmp(VpDebut, VpNom, VpN);
}

/* Ligne « [section] » : renvoie 1 et le nom (début, longueur) */
static int Entete(const char *VpL, const char **VpNom, size_t *VpN)
{
    const char *VlFin;
    VpL += strspn(VpL, " \t");
    if (*VpL != '[' || !(VlFin = strchr(VpL, ']'))) return 0;
    *VpNom = VpL + 1;
    *VpN = VlFin - VpL - 1;
    return 1;
}

/* Ligne « clé=valeur » : renvoie 1, la clé sans blancs (début, longueur) et la valeur */
static int Cle(const char *VpL, const char **VpCle, size_t *VpN, const char **VpVal)
{
    const char *VlEgal = strchr(VpL, '=');
    if (!VlEgal) return 0;
    VpL += strspn(VpL, " \t");
    *VpCle = VpL;
    *VpN = VlEgal > VpL ? VlEgal - VpL : 0;
    while (*VpN && (VpL[*VpN - 1] == ' ' || VpL[*VpN - 1] == '\t')) (*VpN)--;
    *VpVal = VlEgal + 1 + strspn(VlEgal + 1, " \t");
    return 1;
}

/* Valeur de la clé d'une section, ou le défaut ; renvoie la longueur copiée */
int GetPrivateProfileStringA(const char *VpSection, const char *VpCle, const char *VpDefaut,
                             char *VpTampon, int VpTaille, const char *VpFichier)
{
    char *VlChemin = CheminUnix(VpFichier), *VlTexte = Charger(VlChemin), *VlReste = VlTexte, *VlL;
    const char *VlNom, *VlVal = VpDefaut ? VpDefaut : "", *VlV;
    size_t VlN, VlLong;
    int VlDans = 0, VlRes;
    while (*VlReste) {
        VlL = Ligne(&VlReste);
        if (Entete(VlL, &VlNom, &VlN)) VlDans = Meme(VlNom, VlN, VpSection);
        else if (VlDans && VpCle && Cle(VlL, &VlNom, &VlN, &VlV) && Meme(VlNom, VlN, VpCle)) {
            VlVal = VlV;
            break;
        }
    }
    /* Blancs de fin retirés, et les guillemets qui entourent la valeur */
    VlLong = strlen(VlVal);
    while (VlLong && (VlVal[VlLong - 1] == ' ' || VlVal[VlLong - 1] == '\t')) VlLong--;
    if (VlLong >= 2 && (*VlVal == '"' || *VlVal == '\'') && VlVal[VlLong - 1] == *VlVal) {
        VlVal++;
        VlLong -= 2;
    }
    VlRes = Copier(VpTampon, VpTaille, VlVal, VlLong);
    free(VlTexte);
    free(VlChemin);
    return VlRes;
}

/* Écrit ou remplace une clé (section et fichier créés au besoin) ;
   clé Nothing : supprime la section ; valeur Nothing : supprime la clé */
int WritePrivateProfileStringA(const char *VpSection, const char *VpCle, const char *VpValeur,
                               const char *VpFichier)
{
    char *VlChemin = CheminUnix(VpFichier), *VlTexte = Charger(VlChemin), *VlReste = VlTexte, *VlL;
    const char *VlNom, *VlV;
    size_t VlN;
    int VlDans = 0, VlVue = 0, VlVides = 0, VlFait = !VpCle || !VpValeur;
    FILE *VlF = fopen(VlChemin, "w");
    free(VlChemin);
    if (!VlF) { free(VlTexte); return 0; }
    while (*VlReste) {
        VlL = Ligne(&VlReste);
        if (Entete(VlL, &VlNom, &VlN)) {
            /* Fin de la section visée : la nouvelle clé va après sa dernière ligne */
            if (VlDans && !VlFait) { fprintf(VlF, "%s=%s\n", VpCle, VpValeur); VlFait = 1; }
            for (; VlVides; VlVides--) fputc('\n', VlF);
            VlDans = Meme(VlNom, VlN, VpSection);
            VlVue |= VlDans;
            if (VlDans && !VpCle) continue;
        } else if (VlDans) {
            if (!VpCle) continue;
            if (!VlL[strspn(VlL, " \t")]) { VlVides++; continue; }
            for (; VlVides; VlVides--) fputc('\n', VlF);
            if (Cle(VlL, &VlNom, &VlN, &VlV) && Meme(VlNom, VlN, VpCle)) {
                if (!VlFait) fprintf(VlF, "%s=%s\n", VpCle, VpValeur);
                VlFait = 1;
                continue;
            }
        }
        fprintf(VlF, "%s\n", VlL);
    }
    if (!VlFait) {
        if (!VlVue) fprintf(VlF, "[%s]\n", VpSection);
        fprintf(VlF, "%s=%s\n", VpCle, VpValeur);
    }
    for (; VlVides; VlVides--) fputc('\n', VlF);
    fclose(VlF);
    free(VlTexte);
    return 1;
}

/* ===== kernel32 : atomes globaux, gardés dans le processus ===== */

#define CgAtomes 1024
static struct { char *Nom; int Compte; } VgAtomes[CgAtomes];

static int Indice(unsigned short VpAtome)
{
    int VlI = VpAtome - 0xC000;
    return VlI >= 0 && VlI < CgAtomes && VgAtomes[VlI].Nom ? VlI : -1;
}

/* Même texte (sans la casse) : même atome, compteur augmenté */
unsigned short GlobalAddAtomA(const char *VpTexte)
{
    int VlI, VlLibre = -1;
    for (VlI = 0; VlI < CgAtomes; VlI++) {
        if (VgAtomes[VlI].Nom && !strcasecmp(VgAtomes[VlI].Nom, VpTexte)) {
            VgAtomes[VlI].Compte++;
            return 0xC000 + VlI;
        }
        if (!VgAtomes[VlI].Nom && VlLibre < 0) VlLibre = VlI;
    }
    if (VlLibre < 0) return 0;
    VgAtomes[VlLibre].Nom = strdup(VpTexte);
    VgAtomes[VlLibre].Compte = 1;
    return 0xC000 + VlLibre;
}

int GlobalGetAtomNameA(unsigned short VpAtome, char *VpTampon, int VpTaille)
{
    int VlI = Indice(VpAtome);
    return VlI < 0 ? 0 : Copier(VpTampon, VpTaille, VgAtomes[VlI].Nom, strlen(VgAtomes[VlI].Nom));
}

/* Renvoie 0 en cas de succès, l'atome sinon */
unsigned short GlobalDeleteAtom(unsigned short VpAtome)
{
    int VlI = Indice(VpAtome);
    if (VlI < 0) return VpAtome;
    if (--VgAtomes[VlI].Compte == 0) {
        free(VgAtomes[VlI].Nom);
        VgAtomes[VlI].Nom = NULL;
    }
    return 0;
}

/* ===== user32 : aucune fenêtre d'un autre processus n'est joignable ici ===== */

int OpenIcon(void *VpHwnd) { return 0; }
int SetForegroundWindow(void *VpHwnd) { return 0; }
int PostMessageA(void *VpHwnd, unsigned VpMsg, intptr_t VpWParam, intptr_t VpLParam) { return 0; }

/* ===== shell32 : copie de fichiers ===== */

/* SHFILEOPSTRUCT tel que clsFileCopy le marshale en 64 bits (alignement naturel) */
typedef struct {
    void *hwnd;                    /* 0 */
    int wFunc;                     /* 8 */
    const uint16_t *pFrom;         /* 16 : chemins séparés par NUL, liste finie par deux NUL */
    const uint16_t *pTo;           /* 24 */
    uint16_t fFlags;               /* 32 */
    int fAnyOperationsAborted;     /* 36 : Boolean marshalé en BOOL */
    void *hNameMappings;           /* 40 */
    const uint16_t *lpszProgressTitle; /* 48 */
} SHFILEOPSTRUCTW;

#define CgFO_COPY 2
#define CgFOF_MULTIDESTFILES 1

/* Convertit le chemin UTF-16 courant en UTF-8 (« \ » devient « / ») ; renvoie le suivant */
static const uint16_t *Chemin8(const uint16_t *VpW, char *VpDest)
{
    char *VlFin = VpDest + 3 * PATH_MAX - 5;
    uint32_t VlC;
    for (; *VpW && VpDest < VlFin; VpW++) {
        VlC = *VpW;
        if (VlC >= 0xD800 && VlC < 0xDC00 && VpW[1] >= 0xDC00 && VpW[1] < 0xE000)
            VlC = 0x10000 + ((VlC - 0xD800) << 10) + (*++VpW - 0xDC00);
        if (VlC < 0x80) *VpDest++ = VlC == '\\' ? '/' : VlC;
        else if (VlC < 0x800) { *VpDest++ = 0xC0 | VlC >> 6; *VpDest++ = 0x80 | (VlC & 63); }
        else if (VlC < 0x10000) {
            *VpDest++ = 0xE0 | VlC >> 12;
            *VpDest++ = 0x80 | (VlC >> 6 & 63);
            *VpDest++ = 0x80 | (VlC & 63);
        } else {
            *VpDest++ = 0xF0 | VlC >> 18;
            *VpDest++ = 0x80 | (VlC >> 12 & 63);
            *VpDest++ = 0x80 | (VlC >> 6 & 63);
            *VpDest++ = 0x80 | (VlC & 63);
        }
    }
    *VpDest = 0;
    return VpW + 1;
}

/* Copie un fichier (cible remplacée, dossiers créés, dates gardées) ; renvoie 0 ou errno */
static int CopierFichier(const char *VpSource, char *VpCible)
{
    static char VlBloc[65536];
    struct stat VlInfo;
    struct timespec VlDates[2];
    char *VlP;
    ssize_t VlN = 0;
    int VlE, VlS, VlErr = 0;
    if ((VlE = open(VpSource, O_RDONLY)) < 0) return errno;
    fstat(VlE, &VlInfo);
    for (VlP = strchr(VpCible + 1, '/'); VlP; VlP = strchr(VlP + 1, '/')) {
        *VlP = 0;
        mkdir(VpCible, 0777);
        *VlP = '/';
    }
    unlink(VpCible);
    if ((VlS = open(VpCible, O_WRONLY | O_CREAT | O_TRUNC, VlInfo.st_mode & 07777)) < 0) {
        VlErr = errno;
        close(VlE);
        return VlErr;
    }
    while ((VlN = read(VlE, VlBloc, sizeof VlBloc)) > 0)
        if (write(VlS, VlBloc, VlN) != VlN) { VlN = -1; break; }
    if (VlN < 0) VlErr = errno ? errno : EIO;
    VlDates[0] = VlInfo.st_atim;
    VlDates[1] = VlInfo.st_mtim;
    futimens(VlS, VlDates);
    close(VlS);
    close(VlE);
    return VlErr;
}

/* Seul FO_COPY avec FOF_MULTIDESTFILES (une cible par source) est fait ; 0 = succès */
int SHFileOperation(SHFILEOPSTRUCTW *VpOp)
{
    static char VlSource[3 * PATH_MAX], VlCible[3 * PATH_MAX];
    const uint16_t *VlDe = VpOp->pFrom, *VlVers = VpOp->pTo;
    int VlErr, VlRes = 0;
    if (VpOp->wFunc != CgFO_COPY || !(VpOp->fFlags & CgFOF_MULTIDESTFILES) || !VlDe || !VlVers)
        return 0x78; /* DE_ACCESSDENIEDSRC : opération non prise en charge */
    VpOp->fAnyOperationsAborted = 0;
    while (*VlDe && *VlVers) {
        VlDe = Chemin8(VlDe, VlSource);
        VlVers = Chemin8(VlVers, VlCible);
        if ((VlErr = CopierFichier(VlSource, VlCible))) VlRes = VlErr;
    }
    return VlRes;
}

/* ===== shell32 : icône d'un fichier ===== */

/* Icône vide (transparente) 16x16, faite une fois par libgdiplus comme GdipCreateHICONFromBitmap
   (SyncMX en garde une copie ; DestroyIcon la laisse, elle sert à chaque appel) */
static void *VgIcone;

void *SHGetFileInfo(const char *VpChemin, uint16_t VpAttributs, void **VpInfo, uint16_t VpTaille,
                    uint16_t VpDrapeaux)
{
    void *VlLib, *VlBitmap = NULL;
    int (*VlCreer)(int, int, int, int, void *, void **);
    struct { unsigned Version; void *Rappel; int SansFil, SansCodecs; } VlEntree = { 1, NULL, 0, 0 };
    unsigned long VlJeton;
    void *VlSortie[2];
    if (!(VpDrapeaux & 0x100)) return NULL; /* seul SHGFI_ICON est pris en charge */
    if (!VgIcone) {
        VlLib = dlopen("libgdiplus.so.0", RTLD_LAZY);
        VlCreer = dlsym(VlLib, "GdipCreateBitmapFromScan0");
        /* GDI+ pas encore démarré par System.Drawing (état 18) : on le démarre */
        if (VlCreer(16, 16, 0, 0x26200A /* 32bppARGB */, NULL, &VlBitmap) == 18) {
            ((int (*)(unsigned long *, void *, void *))dlsym(VlLib, "GdiplusStartup"))(&VlJeton, &VlEntree, VlSortie);
            VlCreer(16, 16, 0, 0x26200A, NULL, &VlBitmap);
        }
        if (!VlBitmap) return NULL;
        ((int (*)(void *, void **))dlsym(VlLib, "GdipCreateHICONFromBitmap"))(VlBitmap, &VgIcone);
        ((int (*)(void *))dlsym(VlLib, "GdipDisposeImage"))(VlBitmap);
    }
    *VpInfo = VgIcone; /* hIcon, au début de SHFILEINFO */
    return VgIcone;
}

/* user32 : SHGetFileInfo rend toujours la même icône, gardée pour les appels suivants */
int DestroyIcon(void *VpIcone) { return 1; }
