/*
 * Stand-in for the identity card reader library (BeidReader.dll) and for the one Windows call the
 * component makes (kernel32 FormatMessage). These machines have no smart-card reader and no card:
 * this library reads the card that the user or a test lays in the folder named by EID_CARD_DIR.
 *
 *   identity.txt, address.txt, sis.txt   key=value lines, keys as the EIDNative record fields
 *   photo.jpg                            the photo
 *   authentication.crt, ca.crt, nonrepudiation.crt, rootca.crt, rrn.crt   the certificates
 *   pin.txt                              the card's PIN
 *
 * EID_READERS lists the reader names, separated by ';' (one reader when unset).
 *
 * InitReader with a reader selected reports: no card folder, the reader waits (card_waiting); a card
 * folder, the card inserted (card_inserted), then active (card_active) when it holds identity.txt or
 * sis.txt, else invalid (card_invalid). A later card call that finds the folder InitReader saw gone
 * reports the card removed (card_removed), once, then the no-card error.
 */
#include <stddef.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>

#define FIELD 256
#define ERR_NO_CARD ((int)0x8010000C)
#define ERR_FILE_NOT_FOUND ((int)0x80100024)

typedef void (*manager_proc)(void);
typedef void (*manager_error_proc)(int);

typedef struct {
	manager_proc card_active, card_inserted, card_invalid, card_removed, card_waiting;
	manager_error_proc error;
} manager_data;

typedef struct { char street[FIELD], zip[FIELD], municipality[FIELD]; } eid_address;

typedef struct {
	char birthDate[FIELD], birthLocation[FIELD], cardNumber[FIELD], chipNumber[FIELD],
		documentType[FIELD], firstName1[FIELD], firstName2[FIELD], municipality[FIELD], name[FIELD],
		nationality[FIELD], nationalNumber[FIELD], nobleCondition[FIELD], sex[FIELD],
		validityDateBegin[FIELD], validityDateEnd[FIELD];
	int extendedMinority, whiteCane, yellowCane;
} eid_identity;

typedef struct {
	char birthDate[FIELD], captureDate[FIELD], cardName[FIELD], cardNumber[FIELD], firstName[FIELD],
		initial[FIELD], name[FIELD], sex[FIELD], socialSecurityNumber[FIELD],
		validityDateBegin[FIELD], validityDateEnd[FIELD];
} sis_record;

typedef struct { const char *key; size_t offset; int flag; } field;

#define TEXT(type, f) { #f, offsetof(type, f), 0 }
#define FLAG(type, f) { #f, offsetof(type, f), 1 }

static const field address_fields[] = {
	TEXT(eid_address, street), TEXT(eid_address, zip), TEXT(eid_address, municipality), { 0 } };
static const field identity_fields[] = {
	TEXT(eid_identity, birthDate), TEXT(eid_identity, birthLocation), TEXT(eid_identity, cardNumber),
	TEXT(eid_identity, chipNumber), TEXT(eid_identity, documentType), TEXT(eid_identity, firstName1),
	TEXT(eid_identity, firstName2), TEXT(eid_identity, municipality), TEXT(eid_identity, name),
	TEXT(eid_identity, nationality), TEXT(eid_identity, nationalNumber),
	TEXT(eid_identity, nobleCondition), TEXT(eid_identity, sex), TEXT(eid_identity, validityDateBegin),
	TEXT(eid_identity, validityDateEnd), FLAG(eid_identity, extendedMinority),
	FLAG(eid_identity, whiteCane), FLAG(eid_identity, yellowCane), { 0 } };
static const field sis_fields[] = {
	TEXT(sis_record, birthDate), TEXT(sis_record, captureDate), TEXT(sis_record, cardName),
	TEXT(sis_record, cardNumber), TEXT(sis_record, firstName), TEXT(sis_record, initial),
	TEXT(sis_record, name), TEXT(sis_record, sex), TEXT(sis_record, socialSecurityNumber),
	TEXT(sis_record, validityDateBegin), TEXT(sis_record, validityDateEnd), { 0 } };

static manager_data callbacks;
static int initialised;
static int selected = -1;
static char seen_dir[4096];

static const char *reader_names(void)
{
	const char *names = getenv("EID_READERS");
	return names && *names ? names : "Stand-in Card Reader";
}

int GetReadersCount(void)
{
	int count = 1;
	for (const char *p = reader_names(); *p; p++)
		count += *p == ';';
	return count;
}

/* Names one after another, each ended by a zero byte; returns the bytes written or -1. */
int ListReaders(char *buffer, int size)
{
	const char *names = reader_names();
	int length = (int)strlen(names) + 1;
	if (length > size)
		return -1;
	for (int i = 0; i < length; i++)
		buffer[i] = names[i] == ';' ? '\0' : names[i];
	return length;
}

int SelectReader(int number)
{
	selected = number >= 0 && number < GetReadersCount() ? number : -1;
	return selected >= 0;
}

int SelectReaderByName(const char *name)
{
	const char *p = reader_names();
	size_t length = strlen(name);
	for (int i = 0; *p; i++) {
		size_t part = strcspn(p, ";");
		if (part == length && strncmp(p, name, length) == 0)
			return SelectReader(i);
		p += part + (p[part] == ';');
	}
	selected = -1;
	return 0;
}

int GetSelectedReaderIndex(void)
{
	return selected;
}

static void call(manager_proc proc)
{
	if (proc)
		proc();
}

static int is_dir(const char *path)
{
	struct stat st;
	return stat(path, &st) == 0 && S_ISDIR(st.st_mode);
}

static const char *card_dir(void)
{
	const char *dir = getenv("EID_CARD_DIR");
	if (seen_dir[0] && !is_dir(seen_dir)) {
		seen_dir[0] = '\0';
		call(callbacks.card_removed);
	}
	if (!initialised || selected < 0 || !dir || !is_dir(dir))
		return NULL;
	return dir;
}

static int card_has(const char *dir, const char *name)
{
	char path[4096];
	struct stat st;
	snprintf(path, sizeof path, "%s/%s", dir, name);
	return stat(path, &st) == 0;
}

static void report(int error)
{
	if (callbacks.error)
		callbacks.error(error);
}

/* Opens a file of the card; reports the error and returns NULL when there is none. */
static FILE *open_card_file(const char *name)
{
	char path[4096];
	const char *dir = card_dir();
	FILE *f;
	if (!dir) {
		report(ERR_NO_CARD);
		return NULL;
	}
	snprintf(path, sizeof path, "%s/%s", dir, name);
	f = fopen(path, "rb");
	if (!f)
		report(ERR_FILE_NOT_FOUND);
	return f;
}

int InitSelectedReader(const manager_data *md, int number)
{
	const char *dir;
	callbacks = *md;
	initialised = 1;
	seen_dir[0] = '\0';
	if (!SelectReader(number))
		return 1;
	dir = card_dir();
	if (!dir) {
		call(callbacks.card_waiting);
		return 1;
	}
	snprintf(seen_dir, sizeof seen_dir, "%s", dir);
	call(callbacks.card_inserted);
	call(card_has(dir, "identity.txt") || card_has(dir, "sis.txt") ? callbacks.card_active : callbacks.card_invalid);
	return 1;
}

int InitReader(const manager_data *md)
{
	return InitSelectedReader(md, 0);
}

int InitReaderEx(const manager_data *md)
{
	return InitSelectedReader(md, 0);
}

void DoneReader(void)
{
	memset(&callbacks, 0, sizeof callbacks);
	initialised = 0;
	selected = -1;
	seen_dir[0] = '\0';
}

static int read_record(const char *name, const field *fields, void *record, size_t size)
{
	char line[2 * FIELD];
	FILE *f = open_card_file(name);
	if (!f)
		return 0;
	memset(record, 0, size);
	while (fgets(line, sizeof line, f)) {
		char *value = strchr(line, '=');
		if (!value)
			continue;
		*value++ = '\0';
		value[strcspn(value, "\r\n")] = '\0';
		for (const field *fl = fields; fl->key; fl++) {
			if (strcmp(fl->key, line) != 0)
				continue;
			if (fl->flag)
				*(int *)((char *)record + fl->offset) = strcmp(value, "1") == 0 || strcmp(value, "true") == 0;
			else
				snprintf((char *)record + fl->offset, FIELD, "%s", value);
		}
	}
	fclose(f);
	return 1;
}

int ReadAddress(eid_address *address)
{
	return read_record("address.txt", address_fields, address, sizeof *address);
}

int ReadIDData(eid_identity *identity)
{
	return read_record("identity.txt", identity_fields, identity, sizeof *identity);
}

int ReadSISCard(sis_record *record)
{
	return read_record("sis.txt", sis_fields, record, sizeof *record);
}

/* Copies a card file into buffer; returns its length, or -1. */
static int read_data(const char *name, char *buffer, int size)
{
	int length;
	FILE *f = open_card_file(name);
	if (!f)
		return -1;
	length = (int)fread(buffer, 1, (size_t)size, f);
	fclose(f);
	return length;
}

int ReadPictureEx(char *buffer, int size) { return read_data("photo.jpg", buffer, size); }
int ReadAuthenticationCertificate(char *buffer, int size) { return read_data("authentication.crt", buffer, size); }
int ReadCaCertificate(char *buffer, int size) { return read_data("ca.crt", buffer, size); }
int ReadNonRepudiationCertificate(char *buffer, int size) { return read_data("nonrepudiation.crt", buffer, size); }
int ReadRootCaCertificate(char *buffer, int size) { return read_data("rootca.crt", buffer, size); }
int ReadRrnCertificate(char *buffer, int size) { return read_data("rrn.crt", buffer, size); }

static int save_data(const char *name, const char *file_name)
{
	static char buffer[65536];
	int length = read_data(name, buffer, sizeof buffer);
	FILE *out;
	if (length < 0 || !(out = fopen(file_name, "wb")))
		return 0;
	fwrite(buffer, 1, (size_t)length, out);
	return fclose(out) == 0;
}

int SaveAuthenticationCertificate(const char *f) { return save_data("authentication.crt", f); }
int SaveCaCertificate(const char *f) { return save_data("ca.crt", f); }
int SaveNonRepudiationCertificate(const char *f) { return save_data("nonrepudiation.crt", f); }
int SaveRootCaCertificate(const char *f) { return save_data("rootca.crt", f); }
int SaveRrnCertificate(const char *f) { return save_data("rrn.crt", f); }

/* An EID card is one that holds identity data; a SIS card holds only sis.txt. */
int IsEIDCard(void)
{
	const char *dir = card_dir();
	return dir && card_has(dir, "identity.txt");
}

int VerifyPin(const char *pin)
{
	char stored[FIELD] = "";
	FILE *f = open_card_file("pin.txt");
	if (!f)
		return 0;
	if (!fgets(stored, sizeof stored, f))
		stored[0] = '\0';
	fclose(f);
	stored[strcspn(stored, "\r\n")] = '\0';
	return strcmp(stored, pin) == 0;
}

/* Windows' FormatMessage for the codes this library reports; 0 for any other code. */
int FormatMessage(int flags, void *source, int id, int language, char *buffer, int size, void *arguments)
{
	const char *text = id == ERR_NO_CARD ? "No card is in the reader.\r\n"
		: id == ERR_FILE_NOT_FOUND ? "The requested file is not on the card.\r\n" : NULL;
	(void)flags; (void)source; (void)language; (void)arguments;
	if (!text || size <= 0)
		return 0;
	snprintf(buffer, (size_t)size, "%s", text);
	return (int)strlen(buffer);
}
