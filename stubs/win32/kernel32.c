/* Stand-in for the kernel32 functions the files declare that Mono does not map (011's
 * GetUserDefaultLCID): the user's locale of this machine (LC_ALL, LC_MESSAGES, LANG) as a Windows
 * locale id. Built by the build with gcc into libkernel32.so, which Mono loads for "kernel32". */
#include <stdlib.h>
#include <string.h>

static const struct { const char *name; int lcid; } locales[] = {
  { "de_DE", 0x0407 }, { "de_AT", 0x0C07 }, { "de_CH", 0x0807 }, { "de_LU", 0x1007 }, { "de_LI", 0x1407 },
  { "en_US", 0x0409 }, { "en_GB", 0x0809 }, { "en_AU", 0x0C09 }, { "en_CA", 0x1009 }, { "en_IE", 0x1809 },
  { "fr_FR", 0x040C }, { "fr_BE", 0x080C }, { "fr_CA", 0x0C0C }, { "fr_CH", 0x100C }, { "it_IT", 0x0410 },
  { "it_CH", 0x0810 }, { "nl_NL", 0x0413 }, { "nl_BE", 0x0813 }, { "es_ES", 0x0C0A }, { "pt_PT", 0x0816 },
  { "pt_BR", 0x0416 }, { "pl_PL", 0x0415 }, { "da_DK", 0x0406 }, { "sv_SE", 0x041D }, { "nb_NO", 0x0414 },
  { "fi_FI", 0x040B }, { "cs_CZ", 0x0405 }, { "ru_RU", 0x0419 }, { "tr_TR", 0x041F }, { "ja_JP", 0x0411 },
  /* the language alone: its main country */
  { "de", 0x0407 }, { "en", 0x0409 }, { "fr", 0x040C }, { "it", 0x0410 }, { "nl", 0x0413 }, { "es", 0x0C0A },
  { "pt", 0x0816 }, { "pl", 0x0415 }, { "da", 0x0406 }, { "sv", 0x041D }, { "nb", 0x0414 }, { "fi", 0x040B },
  { "cs", 0x0405 }, { "ru", 0x0419 }, { "tr", 0x041F }, { "ja", 0x0411 } };

static const char *locale_name(void) {
  const char *vars[] = { "LC_ALL", "LC_MESSAGES", "LANG" };
  for (int i = 0; i < 3; i++) { const char *v = getenv(vars[i]); if (v && *v) return v; }
  return NULL;
}

int GetUserDefaultLCID(void) {
  const char *name = locale_name();
  size_t n;
  if (!name) return 0x007F;                                  /* LOCALE_INVARIANT */
  n = strcspn(name, ".@");                                    /* "de_DE.UTF-8" -> "de_DE" */
  for (int pass = 0; pass < 2; pass++) {
    for (size_t i = 0; i < sizeof locales / sizeof locales[0]; i++)
      if (strlen(locales[i].name) == n && strncmp(locales[i].name, name, n) == 0) return locales[i].lcid;
    n = strcspn(name, "_.@");                                 /* then the language alone */
  }
  return 0x007F;                                              /* "C", "POSIX" and unknown ones */
}
