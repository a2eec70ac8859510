/*
 * Stand-in for CliSiTef (CliSitef32I.dll), the SiTef client library that TEFSiTef.vb drives
 * through its Declares, together with the pinpad and the SiTef server behind it.
 * Only the functions the code calls, with the same C ABI (char* strings, int returns):
 * ConfiguraIntSiTefInterativo(Ex), IniciaFuncaoSiTefInterativo, ContinuaFuncaoSiTefInterativo,
 * FinalizaTransacaoSiTefInterativo, EscreveMensagemPermanentePinPad, ObtemDadoPinPadDiretoEx.
 * The dialogue uses the commands and field types that TEFSiTef.ExecTEFDedicado handles; every
 * NSU, authorization, brand and receipt is computed from the inputs and a counter kept in
 * clisitef.nsu beside this library (transactions are journaled in clisitef.trn).
 * Settings (environment): TEF_PINPAD = digits "typed" on the pinpad; SITEF_ESPERA = ms the
 * card / PIX payment takes to arrive (default 1500).
 */
#define _GNU_SOURCE
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <stdarg.h>
#include <ctype.h>
#include <time.h>
#include <unistd.h>
#include <dlfcn.h>
#include <arpa/inet.h>

#define EXPORTA __attribute__((visibility("default")))
#define NEGADA 5
#define TXT 4096

/* ---------------------------------------------------------------- configuration */
static int gConfigurado;
static char gEndereco[128], gLoja[16], gTerminal[16], gCnpjLoja[20], gCnpjAutomacao[20];
static char gPinPad[64];
static char gDir[1024];

/* ---------------------------------------------------------------- session */
typedef struct {
    int cmd, tipo, min, max, id, espera; /* espera: ms of cmd 23 polling */
    char txt[TXT];
} Passo;

enum { Q_MODAL = 1, Q_PARC, Q_PRE, Q_SUP, Q_DATA, Q_NSU, Q_ADM, Q_OPER, Q_FONE, Q_VALREC,
       Q_CONF, Q_BANC, Q_BOLETO, Q_CHEQUE, Q_VALOR, Q_PP1, Q_PP2, Q_PP3, Q_PP4 };

static struct {
    int ativa, funcao, erro, final;
    long long valor; /* cents */
    char cupom[64], data[16], hora[16], operador[64], param[512];
    char kind;       /* D debit, C credit, P pix, R top-up, B bill, Q cheque, X cancel */
    int parcelas;
    char preDatado[16];
    Passo fila[48];
    int nfila, ifila;
    Passo hist[16];
    int nhist, pendente;
    long long fimEspera;
    char dataOrig[16];
    long long nsuRef;
    char descRef[64], hostRef[16];
    int operadora;
    char fone[16], docTipo[8];
    int docMin, docMax, docConfirma;
    char registro[256]; /* journal line written when the function ends with 0 */
} s;

static const char *OPERADORAS[] = { "", "CLARO", "OI", "TIM", "VIVO" };
static const long long VALORES_RECARGA[] = { 0, 1500, 2000, 3000, 5000 };

typedef struct { const char *codigo, *nome, *bin, *nfce, *rede, *codRede, *cnpjBase; } Bandeira;
static const Bandeira BANDEIRAS[] = {
    { "00001", "VISA", "411111", "01", "CREDENCIADORA ALFA", "00101", "11222333" },
    { "00002", "MASTERCARD", "510510", "02", "CREDENCIADORA BETA", "00202", "22333444" },
    { "00012", "HIPERCARD", "606282", "07", "CREDENCIADORA GAMA", "00303", "33444555" },
};

/* ---------------------------------------------------------------- helpers */
static const char *nz(const char *p) { return p ? p : ""; }

static void copia(char *dst, size_t n, const char *src)
{
    snprintf(dst, n, "%s", nz(src));
    /* trailing blanks: VB hands fixed-width buffers padded with spaces */
    size_t l = strlen(dst);
    while (l > 0 && (dst[l - 1] == ' ' || dst[l - 1] == '\r' || dst[l - 1] == '\n')) dst[--l] = 0;
    size_t i = 0;
    while (dst[i] == ' ') i++;
    if (i) memmove(dst, dst + i, strlen(dst + i) + 1);
}

static void soDigitos(char *dst, size_t n, const char *src)
{
    size_t j = 0;
    for (src = nz(src); *src && j + 1 < n; src++)
        if (isdigit((unsigned char)*src)) dst[j++] = *src;
    dst[j] = 0;
}

static int todosDigitos(const char *p)
{
    if (!*p) return 0;
    for (; *p; p++) if (!isdigit((unsigned char)*p)) return 0;
    return 1;
}

static long long agoraMs(void)
{
    struct timespec t;
    clock_gettime(CLOCK_MONOTONIC, &t);
    return (long long)t.tv_sec * 1000 + t.tv_nsec / 1000000;
}

static int esperaMs(void)
{
    const char *e = getenv("SITEF_ESPERA");
    return (e && *e) ? atoi(e) : 1500;
}

/* "12,50", "12.5", "1234" -> cents; -1 when it is no value */
static long long centavos(const char *p)
{
    char v[64];
    copia(v, sizeof v, p);
    char *sep = strrchr(v, ',');
    char *pt = strrchr(v, '.');
    if (pt > sep) sep = pt;
    long long inteiro = 0, dec = 0;
    int ndec = 0, achou = 0;
    for (char *c = v; *c; c++) {
        if (c == sep) continue;
        if (!isdigit((unsigned char)*c)) {
            if (*c == '.' || *c == ',') continue; /* group separators */
            return -1;
        }
        achou = 1;
        if (sep && c > sep) {
            if (ndec < 2) { dec = dec * 10 + (*c - '0'); ndec++; }
        } else inteiro = inteiro * 10 + (*c - '0');
    }
    if (!achou) return -1;
    if (ndec == 1) dec *= 10;
    return inteiro * 100 + dec;
}

/* 123456 -> "1.234,56" */
static const char *moeda(long long c, char *out)
{
    char d[32], g[48];
    snprintf(d, sizeof d, "%lld", c / 100);
    int n = strlen(d), j = 0;
    for (int i = 0; i < n; i++) {
        if (i && (n - i) % 3 == 0) g[j++] = '.';
        g[j++] = d[i];
    }
    g[j] = 0;
    sprintf(out, "%s,%02lld", g, c % 100);
    return out;
}

/* DDMMAAAA -> AAAAMMDD when it is a real date, else "" */
static int dataValida(const char *ddmmaaaa, char *aaaammdd)
{
    aaaammdd[0] = 0;
    if (strlen(ddmmaaaa) != 8 || !todosDigitos(ddmmaaaa)) return 0;
    int d = (ddmmaaaa[0] - '0') * 10 + ddmmaaaa[1] - '0';
    int m = (ddmmaaaa[2] - '0') * 10 + ddmmaaaa[3] - '0';
    int a = atoi(ddmmaaaa + 4);
    static const int dias[] = { 31, 28, 31, 30, 31, 30, 31, 31, 30, 31, 30, 31 };
    if (m < 1 || m > 12 || d < 1 || a < 1900) return 0;
    int max = dias[m - 1] + (m == 2 && ((a % 4 == 0 && a % 100) || a % 400 == 0));
    if (d > max) return 0;
    sprintf(aaaammdd, "%04d%02d%02d", a, m, d);
    return 1;
}

/* CPF (11) or CNPJ (14) check digits */
static int documentoValido(const char *doc)
{
    int n = strlen(doc);
    if (n != 11 && n != 14) return 0;
    int iguais = 1;
    for (int i = 1; i < n; i++) if (doc[i] != doc[0]) iguais = 0;
    if (iguais) return 0;
    for (int k = n - 2; k < n; k++) {
        int soma = 0;
        for (int i = 0; i < k; i++) {
            int peso = (n == 11) ? (k + 1 - i) : ((k - i - 1) % 8 + 2);
            soma += (doc[i] - '0') * peso;
        }
        int dv = soma % 11 < 2 ? 0 : 11 - soma % 11;
        if (dv != doc[k] - '0') return 0;
    }
    return 1;
}

/* builds a CNPJ with its check digits from an 8-digit root, branch 0001 */
static void montaCnpj(const char *raiz, char *out)
{
    sprintf(out, "%s0001", raiz);
    for (int k = 12; k < 14; k++) {
        int soma = 0;
        for (int i = 0; i < k; i++) soma += (out[i] - '0') * ((k - i - 1) % 8 + 2);
        out[k] = '0' + (soma % 11 < 2 ? 0 : 11 - soma % 11);
    }
    out[14] = 0;
}

static int mod10(const char *p, int n)
{
    int soma = 0, peso = 2;
    for (int i = n - 1; i >= 0; i--) {
        int v = (p[i] - '0') * peso;
        soma += v / 10 + v % 10;
        peso = peso == 2 ? 1 : 2;
    }
    return (10 - soma % 10) % 10;
}

static int mod11(const char *p, int n, int boleto)
{
    int soma = 0, peso = 2;
    for (int i = n - 1; i >= 0; i--) {
        soma += (p[i] - '0') * peso;
        peso = peso == 9 ? 2 : peso + 1;
    }
    int r = 11 - soma % 11;
    if (boleto) return (r == 0 || r == 10 || r == 11) ? 1 : r;
    return (soma % 11 == 0 || soma % 11 == 1) ? 0 : r;
}

/* ---------------------------------------------------------------- state files */
static void caminho(char *out, size_t n, const char *nome)
{
    if (!gDir[0]) {
        Dl_info info;
        if (dladdr((void *)caminho, &info) && info.dli_fname) {
            snprintf(gDir, sizeof gDir, "%s", info.dli_fname);
            char *b = strrchr(gDir, '/');
            if (b) *b = 0; else strcpy(gDir, ".");
        } else strcpy(gDir, ".");
    }
    snprintf(out, n, "%s/%s", gDir, nome);
}

static long long proximoNsu(void)
{
    char arq[1100];
    caminho(arq, sizeof arq, "clisitef.nsu");
    long long n = 0;
    FILE *f = fopen(arq, "r");
    if (f) { if (fscanf(f, "%lld", &n) != 1) n = 0; fclose(f); }
    n++;
    f = fopen(arq, "w");
    if (!f) return -1;
    fprintf(f, "%lld\n", n);
    fclose(f);
    return n;
}

/* journal: nsu;nsuHost;data;hora;cupom;valor;kind;estado(P/C/D/K);ref;descricao */
typedef struct { long long nsu, valor, ref; char host[16], data[16], hora[16], cupom[64], kind, estado, desc[64]; } Registro;

static int leJournal(Registro *r, int max)
{
    char arq[1100], linha[512];
    caminho(arq, sizeof arq, "clisitef.trn");
    FILE *f = fopen(arq, "r");
    int n = 0;
    if (!f) return 0;
    while (n < max && fgets(linha, sizeof linha, f)) {
        Registro *x = &r[n];
        memset(x, 0, sizeof *x);
        char k[4] = "", e[4] = "";
        if (sscanf(linha, "%lld;%15[^;];%15[^;];%15[^;];%63[^;];%lld;%3[^;];%3[^;];%lld;%63[^\n]",
                   &x->nsu, x->host, x->data, x->hora, x->cupom, &x->valor, k, e, &x->ref, x->desc) >= 9) {
            if (!strcmp(x->cupom, "-")) x->cupom[0] = 0;
            x->kind = k[0];
            x->estado = e[0];
            n++;
        }
    }
    fclose(f);
    return n;
}

static void gravaJournal(Registro *r, int n)
{
    char arq[1100];
    caminho(arq, sizeof arq, "clisitef.trn");
    FILE *f = fopen(arq, "w");
    if (!f) return;
    for (int i = 0; i < n; i++)
        fprintf(f, "%lld;%s;%s;%s;%s;%lld;%c;%c;%lld;%s\n", r[i].nsu, r[i].host, r[i].data, r[i].hora,
                r[i].cupom[0] ? r[i].cupom : "-", r[i].valor, r[i].kind, r[i].estado, r[i].ref, r[i].desc);
    fclose(f);
}

static void anexaJournal(const char *linha)
{
    char arq[1100];
    caminho(arq, sizeof arq, "clisitef.trn");
    FILE *f = fopen(arq, "a");
    if (f) { fputs(linha, f); fclose(f); }
}

/* ---------------------------------------------------------------- dialogue queue */
static Passo *poe(int cmd, int tipo, int min, int max, int id, const char *fmt, ...)
{
    if (s.nfila >= (int)(sizeof s.fila / sizeof s.fila[0])) return NULL;
    Passo *p = &s.fila[s.nfila++];
    memset(p, 0, sizeof *p);
    p->cmd = cmd; p->tipo = tipo; p->min = min; p->max = max; p->id = id;
    va_list ap;
    va_start(ap, fmt);
    vsnprintf(p->txt, TXT, fmt, ap);
    va_end(ap);
    return p;
}
#define msg(cmd, ...) poe(cmd, -1, 0, 0, 0, __VA_ARGS__)
#define campo(tipo, ...) poe(0, tipo, 0, 0, 0, __VA_ARGS__)
static void espera(int ms) { Passo *p = poe(23, -1, 0, 0, 0, ""); if (p) p->espera = ms; }
static void nova(void) { s.nfila = s.ifila = 0; }

/* shows the reason and re-asks the question just answered */
static void repete(const char *motivo)
{
    Passo q = s.hist[s.nhist > 0 ? --s.nhist : 0];
    nova();
    msg(22, "%s", motivo);
    s.fila[s.nfila++] = q;
}

static void nega(const char *motivo)
{
    nova();
    msg(22, "%s", motivo);
    s.final = NEGADA;
}

/* ---------------------------------------------------------------- approvals */
static const char *nomeModalidade(char *out)
{
    switch (s.kind) {
    case 'D': strcpy(out, s.preDatado[0] ? "DEBITO PRE-DATADO" : "DEBITO A VISTA"); break;
    case 'C': if (s.parcelas > 1) sprintf(out, "CREDITO PARCELADO %dX", s.parcelas); else strcpy(out, "CREDITO A VISTA"); break;
    case 'P': strcpy(out, "CARTEIRA DIGITAL PIX"); break;
    case 'R': sprintf(out, "RECARGA CELULAR %s", OPERADORAS[s.operadora]); break;
    case 'B': strcpy(out, "PAGAMENTO DE CONTA"); break;
    case 'Q': strcpy(out, "DEPOSITO EM CHEQUE"); break;
    default: snprintf(out, 64, "CANCELAMENTO %s", s.descRef); break;
    }
    return out;
}

static void comprovante(int tipo, const char *via, const char *titulo, const char *modal, const Bandeira *b,
                        const char *final4, long long nsu, const char *host, const char *aut, const char *extra)
{
    char v[32], cnpj[64] = "";
    if (gCnpjLoja[0]) snprintf(cnpj, sizeof cnpj, "CNPJ: %s\n", gCnpjLoja);
    poe(0, tipo, 0, 0, 0,
        "%s\n%s\n%sLOJA: %s  TERMINAL: %s\n%s%s%s%s%s\n%.2s/%.2s/%.4s %.2s:%.2s:%.2s\nVALOR: R$ %s\n"
        "NSU SITEF: %06lld  NSU HOST: %s\nAUTORIZACAO: %s\n%s%sOPERADOR: %s\n",
        titulo, via, cnpj, gLoja, gTerminal, b ? b->nome : "", b ? "  " : "", modal,
        final4 ? "\nCARTAO: ************" : "", final4 ? final4 : "",
        s.data + 6, s.data + 4, s.data, s.hora, s.hora + 2, s.hora + 4, moeda(s.valor, v),
        nsu, host, aut, extra ? extra : "",
        s.kind == 'D' ? "TRANSACAO AUTORIZADA MEDIANTE USO DE SENHA PESSOAL\n" : "", s.operador);
}

/* queues the approval: messages, result fields, journal line */
static void aprova(const char *extra)
{
    long long nsu = proximoNsu();
    if (nsu < 0) { nega("Erro de acesso na pasta CliSiTef"); return; }
    long long c = s.valor;
    const Bandeira *b = NULL;
    if (s.kind == 'D' || s.kind == 'C') b = &BANDEIRAS[(nsu + c) % 3];
    char modal[64], host[16], aut[16], final4[8], cnpj[16], cod[8];
    nomeModalidade(modal);
    snprintf(host, sizeof host, "%09lld", (nsu * 104729 + c * 31 + s.funcao) % 1000000000LL);
    snprintf(aut, sizeof aut, "%06lld", (nsu * 7919 + c * 13 + s.kind) % 1000000LL);
    snprintf(final4, sizeof final4, "%04lld", (nsu * 7741 + c) % 10000);
    snprintf(cod, sizeof cod, "%c%03d", s.kind, s.kind == 'C' ? s.parcelas : (s.preDatado[0] != 0));

    msg(3, "Transacao aprovada");
    if (b) msg(3, "Retire o cartao da leitora");
    espera(esperaMs() / 4);
    msg(16, "");
    campo(100, "%s", cod);
    campo(101, "%s", modal);
    campo(105, "%s%s", s.data, s.hora);
    if (s.kind == 'R' || s.kind == 'B' || s.kind == 'Q') {
        campo(591, "%lld", c);
        if (s.kind == 'R') campo(599, "%s", s.fone);
    }
    if (b) {
        campo(132, "%s", b->codigo);
        campo(136, "%s", b->bin);
        campo(1190, "%s", final4);
    }
    const char *titulo = s.kind == 'X' ? "COMPROVANTE DE CANCELAMENTO" : "COMPROVANTE DE TRANSACAO";
    comprovante(121, "VIA CLIENTE", titulo, modal, b, b ? final4 : NULL, nsu, host, aut, extra);
    comprovante(122, "VIA ESTABELECIMENTO", titulo, modal, b, b ? final4 : NULL, nsu, host, aut, extra);
    campo(133, "%lld", nsu);
    campo(134, "%s", host);
    if (s.kind == 'X') campo(1321, "%s", s.hostRef);
    const Bandeira *rede = b ? b : &BANDEIRAS[nsu % 3];
    campo(156, "%s", s.kind == 'P' ? "PIX" : rede->rede);
    campo(158, "%s", rede->codRede);
    montaCnpj(rede->cnpjBase, cnpj);
    campo(950, "%s", cnpj);
    campo(951, "%s", b ? b->nfce : "99");
    campo(952, "%s", aut);
    snprintf(s.registro, sizeof s.registro, "%lld;%s;%s;%s;%s;%lld;%c;P;%lld;%s\n", nsu, host, s.data, s.hora,
             s.cupom[0] ? s.cupom : "-", c, s.kind, s.nsuRef, modal);
    s.final = 0;
}

static void cartao(void)
{
    msg(3, "Insira ou passe o cartao na leitora");
    espera(esperaMs());
    msg(2, "AGUARDE A SENHA");
    espera(esperaMs() / 3);
    msg(1, "Aguarde, em processamento...");
    char extra[64] = "";
    if (s.preDatado[0]) snprintf(extra, sizeof extra, "PRE-DATADO PARA %.2s/%.2s/%.4s\n", s.preDatado + 6, s.preDatado + 4, s.preDatado);
    if (s.parcelas > 1) {
        char v[32];
        snprintf(extra, sizeof extra, "%d PARCELAS DE R$ %s\n", s.parcelas, moeda(s.valor / s.parcelas, v));
    }
    aprova(extra);
}

/* PIX "copia e cola" text (BR Code: EMV fields with CRC16) */
static unsigned crc16(const char *p)
{
    unsigned crc = 0xFFFF;
    for (; *p; p++) {
        crc ^= (unsigned char)*p << 8;
        for (int i = 0; i < 8; i++) crc = (crc & 0x8000) ? ((crc << 1) ^ 0x1021) & 0xFFFF : (crc << 1) & 0xFFFF;
    }
    return crc;
}

static void pix(void)
{
    long long n = proximoNsu();
    char txid[32], url[96], conta[160], valor[24], nome[40], adic[48], qr[512];
    snprintf(txid, sizeof txid, "SITEF%s%lld%08lld", s.data, s.valor, n);
    snprintf(url, sizeof url, "qrpix.local/v2/%s", txid);
    snprintf(conta, sizeof conta, "0014BR.GOV.BCB.PIX25%02d%s", (int)strlen(url), url);
    snprintf(valor, sizeof valor, "%lld.%02lld", s.valor / 100, s.valor % 100);
    snprintf(nome, sizeof nome, "LOJA %s", gLoja);
    snprintf(adic, sizeof adic, "05%02d%.25s", (int)strlen(txid) > 25 ? 25 : (int)strlen(txid), txid);
    snprintf(qr, sizeof qr, "00020101021226%02d%s52040000530398654%02d%s5802BR59%02d%s6006BRASIL62%02d%s6304",
             (int)strlen(conta), conta, (int)strlen(valor), valor, (int)strlen(nome), nome, (int)strlen(adic), adic);
    sprintf(qr + strlen(qr), "%04X", crc16(qr));
    msg(3, "Gerando QR Code PIX...");
    if (strstr(s.param, "DevolveStringQRCode=1")) poe(50, -1, 0, 0, 0, "%s", qr);
    else msg(3, "Leia o QR Code no PinPad");
    espera(esperaMs());
    msg(51, "");
    aprova(NULL);
}

/* ---------------------------------------------------------------- bills and cheques */
/* bank slip (44/47) or collection (44/48): fills the 44-digit bar code, 0 when invalid */
static int codigoBarras(const char *d, char *barras)
{
    int n = strlen(d);
    if (n == 44) strcpy(barras, d);
    else if (n == 47) {
        if (mod10(d, 9) != d[9] - '0' || mod10(d + 10, 10) != d[20] - '0' || mod10(d + 21, 10) != d[31] - '0') return 0;
        sprintf(barras, "%.4s%c%.14s%.5s%.10s%.10s", d, d[32], d + 33, d + 4, d + 10, d + 21);
    } else if (n == 48) {
        int m11 = d[2] == '8' || d[2] == '9';
        for (int i = 0; i < 4; i++) {
            const char *b = d + i * 12;
            if ((m11 ? mod11(b, 11, 0) : mod10(b, 11)) != b[11] - '0') return 0;
        }
        sprintf(barras, "%.11s%.11s%.11s%.11s", d, d + 12, d + 24, d + 36);
    } else return 0;
    char semDv[44];
    memcpy(semDv, barras, 4);
    memcpy(semDv + 4, barras + 5, 39);
    if (barras[0] == '8') {
        int m11 = barras[2] == '8' || barras[2] == '9';
        memcpy(semDv, barras, 3);
        memcpy(semDv + 3, barras + 4, 40);
        return (m11 ? mod11(semDv, 43, 0) : mod10(semDv, 43)) == barras[3] - '0';
    }
    return mod11(semDv, 43, 1) == barras[4] - '0';
}

/* CMC7: bank+branch (7) dv2, clearing+number+type (10), dv1, account (10) dv3 */
static int cmc7Valido(const char *c)
{
    if (strlen(c) != 30 || !todosDigitos(c)) return 0;
    return mod10(c, 7) == c[7] - '0' && mod10(c + 8, 10) == c[18] - '0' && mod10(c + 19, 10) == c[29] - '0';
}

/* ---------------------------------------------------------------- pinpad */
static int lePinPad(char *out, int min, int max)
{
    soDigitos(out, 64, getenv("TEF_PINPAD"));
    int n = strlen(out);
    return n > 0 && n >= min && n <= max;
}

/* ---------------------------------------------------------------- the function's start */
static void titulo(const char *t) { msg(15, "%s", t); }

static void inicio(void)
{
    int venda = s.funcao == 0 || s.funcao == 2 || s.funcao == 3 || s.funcao == 122;
    if (venda && s.valor <= 0) { nega("Valor da transacao invalido"); return; }
    switch (s.funcao) {
    case 0:
        titulo("Venda");
        msg(4, "Selecione a forma de pagamento");
        poe(21, -1, 1, 1, Q_MODAL, "1:Cartao de Debito;2:Cartao de Credito;3:Debito Pre-datado;");
        break;
    case 2: titulo("Venda Debito"); s.kind = 'D'; cartao(); break;
    case 3: titulo("Venda Credito"); s.kind = 'C';
        poe(30, 505, 1, 2, Q_PARC, "Forneca o numero de parcelas (1 = a vista)");
        break;
    case 122: titulo("PIX"); s.kind = 'P'; pix(); break;
    case 110:
        titulo("Funcoes administrativas");
        msg(4, "Selecione a funcao");
        poe(21, -1, 1, 1, Q_ADM, "1:Teste de comunicacao;2:Reimpressao do ultimo comprovante;3:Resumo de vendas do dia;");
        break;
    case 200: case 210: case 211: case 123:
        titulo(s.funcao == 210 ? "Cancelamento Credito" : s.funcao == 211 ? "Cancelamento Debito"
               : s.funcao == 123 ? "Cancelamento Carteira Digital" : "Cancelamento");
        s.kind = 'X';
        poe(30, 500, 4, 8, Q_SUP, "Forneca a senha do supervisor");
        break;
    case 300:
        titulo("Recarga de celular");
        msg(4, "Selecione a operadora");
        poe(21, -1, 1, 1, Q_OPER, "1:Claro;2:Oi;3:Tim;4:Vivo;");
        break;
    case 310:
        titulo("Correspondente bancario");
        msg(4, "Selecione o servico");
        poe(21, -1, 1, 1, Q_BANC, "1:Pagamento de conta;2:Deposito em cheque;");
        break;
    case 789: case 670:
        poe(29, 2967, 1, 2, Q_PP1, "Tipo do dado a ler no PinPad");
        break;
    default:
        s.final = -3;
    }
}

static void resumo(void)
{
    static Registro r[2000];
    int n = leJournal(r, 2000);
    char txt[TXT], v[32];
    long long tot[5] = { 0 }, qtd[5] = { 0 };
    const char *nomes[] = { "DEBITO", "CREDITO", "PIX", "OUTROS", "CANCELAMENTOS" };
    int len = snprintf(txt, sizeof txt, "RESUMO DE VENDAS %.2s/%.2s/%.4s\nLOJA %s TERMINAL %s\n\n",
                       s.data + 6, s.data + 4, s.data, gLoja, gTerminal);
    for (int i = 0; i < n; i++) {
        if (strcmp(r[i].data, s.data) || (r[i].estado != 'C' && r[i].estado != 'K')) continue;
        int k = r[i].kind == 'D' ? 0 : r[i].kind == 'C' ? 1 : r[i].kind == 'P' ? 2 : r[i].kind == 'X' ? 4 : 3;
        tot[k] += r[i].valor;
        qtd[k]++;
        if (len < TXT - 200)
            len += snprintf(txt + len, sizeof txt - len, "NSU %06lld %-24s R$ %s%s\n", r[i].nsu, r[i].desc,
                            moeda(r[i].valor, v), r[i].estado == 'K' ? " (CANCELADA)" : "");
    }
    len += snprintf(txt + len, sizeof txt - len, "\n");
    for (int k = 0; k < 5; k++)
        len += snprintf(txt + len, sizeof txt - len, "%-14s %3lld  R$ %s\n", nomes[k], qtd[k], moeda(tot[k], v));
    msg(22, "%s", txt);
}

static void reimpressao(void)
{
    static Registro r[2000];
    int n = leJournal(r, 2000), i;
    for (i = n - 1; i >= 0 && r[i].estado != 'C' && r[i].estado != 'K'; i--) ;
    if (i < 0) { msg(22, "Nao ha comprovante para reimprimir"); return; }
    char v[32];
    for (int via = 121; via <= 122; via++)
        poe(0, via, 0, 0, 0, "REIMPRESSAO\n%s\nLOJA: %s  TERMINAL: %s\n%s\n%.2s/%.2s/%.4s %.2s:%.2s:%.2s\nVALOR: R$ %s\nNSU SITEF: %06lld  NSU HOST: %s\n",
            via == 121 ? "VIA CLIENTE" : "VIA ESTABELECIMENTO", gLoja, gTerminal, r[i].desc, r[i].data + 6, r[i].data + 4,
            r[i].data, r[i].hora, r[i].hora + 2, r[i].hora + 4, moeda(r[i].valor, v), r[i].nsu, r[i].host);
}

/* ---------------------------------------------------------------- answers */
static void responde(int id, const char *resp)
{
    char dig[64], d8[16], v[32];
    int op = atoi(resp);
    soDigitos(dig, sizeof dig, resp);
    nova();
    switch (id) {
    case Q_MODAL:
        if (op < 1 || op > 3) { repete("Opcao invalida"); return; }
        msg(14, "");
        if (op == 2) { s.kind = 'C'; poe(30, 505, 1, 2, Q_PARC, "Forneca o numero de parcelas (1 = a vista)"); }
        else if (op == 3) { s.kind = 'D'; poe(30, 506, 8, 10, Q_PRE, "Data do pre-datado (DDMMAAAA)"); }
        else { s.kind = 'D'; cartao(); }
        break;
    case Q_PARC:
        if (!todosDigitos(dig) || op < 1 || op > 12) { repete("Numero de parcelas invalido (1 a 12)"); return; }
        s.parcelas = op;
        cartao();
        break;
    case Q_PRE:
        if (!dataValida(dig, d8) || strcmp(d8, s.data) <= 0) { repete("Data do pre-datado invalida"); return; }
        strcpy(s.preDatado, d8);
        cartao();
        break;
    case Q_SUP:
        if (strlen(dig) < 4 || strlen(dig) > 8 || strlen(dig) != strlen(resp)) { repete("Senha do supervisor invalida"); return; }
        poe(30, 510, 8, 10, Q_DATA, "Data da transacao original (DDMMAAAA)");
        break;
    case Q_DATA:
        if (!dataValida(dig, d8) || strcmp(d8, s.data) > 0) { repete("Data invalida"); return; }
        strcpy(s.dataOrig, d8);
        poe(30, 502, 1, 9, Q_NSU, "NSU SiTef da transacao original");
        break;
    case Q_NSU: {
        static Registro r[2000];
        int n = leJournal(r, 2000), i;
        long long nsu = atoll(dig);
        for (i = 0; i < n && !(r[i].nsu == nsu && !strcmp(r[i].data, s.dataOrig) && r[i].kind != 'X'); i++) ;
        char k = s.funcao == 210 ? 'C' : s.funcao == 211 ? 'D' : s.funcao == 123 ? 'P' : 0;
        if (!todosDigitos(dig) || i == n || r[i].estado == 'P' || r[i].estado == 'D') { nega("Transacao original nao encontrada"); return; }
        if (r[i].estado == 'K') { nega("Transacao ja cancelada"); return; }
        if (k && r[i].kind != k) { nega("Transacao original de outra modalidade"); return; }
        if (r[i].valor != s.valor) { nega("Valor nao confere com o da transacao original"); return; }
        s.nsuRef = nsu;
        snprintf(s.descRef, sizeof s.descRef, "%.50s", r[i].desc);
        snprintf(s.hostRef, sizeof s.hostRef, "%s", r[i].host);
        if (r[i].kind == 'D' || r[i].kind == 'C') { msg(3, "Insira ou passe o cartao na leitora"); espera(esperaMs()); }
        msg(1, "Aguarde, em processamento...");
        char extra[96];
        snprintf(extra, sizeof extra, "CANCELADA: %s NSU %06lld\n", r[i].desc, nsu);
        aprova(extra);
        break;
    }
    case Q_ADM:
        if (op < 1 || op > 3) { repete("Opcao invalida"); return; }
        msg(14, "");
        if (op == 1) {
            msg(3, "Testando comunicacao com o SiTef...");
            espera(esperaMs() / 3);
            msg(22, "Comunicacao com o SiTef OK\nServidor %s\nLoja %s Terminal %s", gEndereco, gLoja, gTerminal);
        } else if (op == 2) reimpressao();
        else resumo();
        msg(16, "");
        break;
    case Q_OPER:
        if (op < 1 || op > 4) { repete("Opcao invalida"); return; }
        msg(14, "");
        s.operadora = op;
        s.kind = 'R';
        poe(30, 501, 10, 11, Q_FONE, "Informe DDD e numero do celular");
        break;
    case Q_FONE:
        if (strlen(dig) < 10 || strlen(dig) > 11 || dig[0] == '0' || dig[1] == '0' || (strlen(dig) == 11 && dig[2] != '9')) {
            repete("Numero de celular invalido");
            return;
        }
        strcpy(s.fone, dig);
        msg(4, "Valor da recarga %s", OPERADORAS[s.operadora]);
        poe(21, -1, 1, 1, Q_VALREC, "1:R$ 15,00;2:R$ 20,00;3:R$ 30,00;4:R$ 50,00;");
        break;
    case Q_VALREC:
        if (op < 1 || op > 4) { repete("Opcao invalida"); return; }
        msg(14, "");
        s.valor = VALORES_RECARGA[op];
        poe(20, -1, 0, 1, Q_CONF, "Confirma recarga %s de R$ %s para (%.2s) %s?", OPERADORAS[s.operadora],
            moeda(s.valor, v), s.fone, s.fone + 2);
        break;
    case Q_BANC:
        if (op < 1 || op > 2) { repete("Opcao invalida"); return; }
        msg(14, "");
        if (op == 1) { s.kind = 'B'; poe(35, 503, 44, 48, Q_BOLETO, "Digite ou leia o codigo de barras"); }
        else { s.kind = 'Q'; poe(31, 504, 30, 30, Q_CHEQUE, "Digite o CMC7 do cheque"); }
        break;
    case Q_BOLETO: {
        char barras[48];
        if (!codigoBarras(dig, barras)) { repete("Codigo de barras invalido"); return; }
        char val[16];
        if (barras[0] == '8') snprintf(val, sizeof val, "%.11s", barras + 4);
        else snprintf(val, sizeof val, "%.10s", barras + 9);
        s.valor = atoll(val);
        if (s.valor > 0)
            poe(20, -1, 0, 1, Q_CONF, "Confirma pagamento da conta de R$ %s?", moeda(s.valor, v));
        else poe(34, 145, 1, 12, Q_VALOR, "Valor do pagamento");
        break;
    }
    case Q_CHEQUE:
        if (!cmc7Valido(dig)) { repete("CMC7 invalido"); return; }
        poe(34, 145, 1, 12, Q_VALOR, "Valor do cheque");
        break;
    case Q_VALOR: {
        long long c = centavos(resp);
        if (c <= 0) { repete("Valor invalido"); return; }
        s.valor = c;
        poe(20, -1, 0, 1, Q_CONF, "Confirma %s de R$ %s?", s.kind == 'Q' ? "deposito do cheque" : "pagamento da conta", moeda(c, v));
        break;
    }
    case Q_CONF:
        if (strcmp(resp, "0")) { s.final = -2; return; }
        msg(1, "Aguarde, em processamento...");
        espera(esperaMs() / 3);
        aprova(s.kind == 'R' ? "RECARGA EFETUADA\n" : NULL);
        break;
    case Q_PP1:
        snprintf(s.docTipo, sizeof s.docTipo, "%s", resp);
        poe(29, 2968, 1, 2, Q_PP2, "Tamanho minimo");
        break;
    case Q_PP2: s.docMin = op; poe(29, 2969, 1, 2, Q_PP3, "Tamanho maximo"); break;
    case Q_PP3: s.docMax = op; poe(29, 2970, 1, 1, Q_PP4, "Confirmacao no PinPad"); break;
    case Q_PP4: {
        char doc[64];
        int cpf = !strcmp(s.docTipo, "7"), cnpj = !strcmp(s.docTipo, "D");
        s.docConfirma = op;
        msg(2, cpf ? "Digite o CPF no PinPad" : cnpj ? "Digite o CNPJ no PinPad" : "Digite o documento no PinPad");
        espera(esperaMs() / 3);
        if (!lePinPad(doc, s.docMin, s.docMax) || ((cpf || cnpj) && !documentoValido(doc))) {
            msg(20, "Leitura CANCELADA no PinPad");
            s.final = -2;
            return;
        }
        campo(2971, "%s", doc);
        s.final = 0;
        break;
    }
    }
}

/* ---------------------------------------------------------------- exported functions */
static int enderecoValido(const char *ip)
{
    char v[128], *save = NULL;
    copia(v, sizeof v, ip);
    if (!v[0]) return 0;
    for (char *p = strtok_r(v, ";", &save); p; p = strtok_r(NULL, ";", &save)) {
        char *porta = strchr(p, ':');
        if (porta) { *porta++ = 0; if (!todosDigitos(porta) || atoi(porta) < 1 || atoi(porta) > 65535) return 0; }
        struct in_addr a;
        if (strcmp(p, "localhost") && inet_pton(AF_INET, p, &a) != 1) return 0;
    }
    return 1;
}

static int alfanumerico(const char *p, int min, int max)
{
    int n = strlen(p);
    if (n < min || n > max) return 0;
    for (; *p; p++) if (!isalnum((unsigned char)*p)) return 0;
    return 1;
}

EXPORTA int ConfiguraIntSiTefInterativo(const char *pEnderecoIP, const char *pCodigoLoja, const char *pNumeroTerminal,
                                        int ConfiguraResultado)
{
    char loja[64], term[64], arq[1100];
    (void)ConfiguraResultado;
    gConfigurado = 0;
    copia(loja, sizeof loja, pCodigoLoja);
    copia(term, sizeof term, pNumeroTerminal);
    if (!enderecoValido(pEnderecoIP)) return 1;
    if (!alfanumerico(loja, 1, 8)) return 2;
    if (!alfanumerico(term, 8, 8)) return 3;
    caminho(arq, sizeof arq, "clisitef.nsu");
    FILE *f = fopen(arq, "a");
    if (!f) return 10;
    fclose(f);
    copia(gEndereco, sizeof gEndereco, pEnderecoIP);
    snprintf(gLoja, sizeof gLoja, "%s", loja);
    snprintf(gTerminal, sizeof gTerminal, "%s", term);
    gCnpjLoja[0] = gCnpjAutomacao[0] = 0;
    gConfigurado = 1;
    return 0;
}

EXPORTA int ConfiguraIntSiTefInterativoEx(const char *pEnderecoIP, const char *pCodigoLoja, const char *pNumeroTerminal,
                                          int ConfiguraResultado, const char *pParametrosAdicionais)
{
    int r = ConfiguraIntSiTefInterativo(pEnderecoIP, pCodigoLoja, pNumeroTerminal, ConfiguraResultado);
    const char *p = strstr(nz(pParametrosAdicionais), "ParmsClient=");
    if (r == 0 && p) {
        const char *a = strstr(p, "1="), *b = strstr(p, "2=");
        if (a) sscanf(a + 2, "%19[0-9]", gCnpjLoja);
        if (b) sscanf(b + 2, "%19[0-9]", gCnpjAutomacao);
    }
    return r;
}

EXPORTA int IniciaFuncaoSiTefInterativo(int Funcao, const char *pValor, const char *pCuponFiscal, const char *pDataFiscal,
                                        const char *pHorario, const char *pOperador, const char *pParamAdic)
{
    memset(&s, 0, sizeof s);
    s.ativa = 1;
    if (!gConfigurado) { s.erro = -1; return -1; }
    s.funcao = Funcao;
    s.valor = centavos(pValor);
    copia(s.cupom, sizeof s.cupom, pCuponFiscal);
    copia(s.data, sizeof s.data, pDataFiscal);
    copia(s.hora, sizeof s.hora, pHorario);
    copia(s.operador, sizeof s.operador, pOperador);
    copia(s.param, sizeof s.param, pParamAdic);
    if (strlen(s.data) != 8 || !todosDigitos(s.data) || strlen(s.hora) != 6 || !todosDigitos(s.hora)) {
        time_t t = time(NULL);
        struct tm tm;
        localtime_r(&t, &tm);
        strftime(s.data, sizeof s.data, "%Y%m%d", &tm);
        strftime(s.hora, sizeof s.hora, "%H%M%S", &tm);
    }
    s.final = 0;
    inicio();
    return 10000;
}

EXPORTA int ContinuaFuncaoSiTefInterativo(int *pProximoComando, int *pTipoCampo, int *pTamanhoMinimo, int *pTamanhoMaximo,
                                          char *pBuffer, int TamMaxBuffer, int ContinuaNavegacao)
{
    int cap = TamMaxBuffer;
    if (!s.ativa) return -1;
    if (s.erro) { s.ativa = 0; return s.erro; }
    if (ContinuaNavegacao == -1) { s.ativa = 0; return -2; }
    if (s.pendente) {
        int id = s.pendente;
        s.pendente = 0;
        if (ContinuaNavegacao == 1) {
            /* back: the previous question again (or this one, when it is the first) */
            Passo q = s.hist[s.nhist > 0 ? --s.nhist : 0];
            if (s.nhist > 0) q = s.hist[--s.nhist];
            nova();
            s.fila[s.nfila++] = q;
        } else {
            char resp[TXT];
            copia(resp, sizeof resp, pBuffer);
            responde(id, resp);
        }
    }
    Passo *p = NULL;
    while (s.ifila < s.nfila) {
        p = &s.fila[s.ifila];
        if (!p->espera) break;
        if (!s.fimEspera) s.fimEspera = agoraMs() + p->espera;
        if (agoraMs() < s.fimEspera) { usleep(100000); break; }
        s.fimEspera = 0;
        s.ifila++;
        p = NULL;
    }
    if (s.ifila >= s.nfila) {
        s.ativa = 0;
        if (s.final == 0 && s.registro[0]) anexaJournal(s.registro);
        return s.final;
    }
    if (!p->espera) s.ifila++;
    *pProximoComando = p->cmd;
    *pTipoCampo = p->tipo;
    *pTamanhoMinimo = p->min;
    *pTamanhoMaximo = p->max;
    if (pBuffer && cap > 0) {
        int n = strlen(p->txt);
        if (n > cap - 1) n = cap - 1;
        memcpy(pBuffer, p->txt, n);
        pBuffer[n] = 0;
    }
    if (p->id) {
        s.pendente = p->id;
        if (s.nhist < 16) s.hist[s.nhist++] = *p;
    }
    if (p->cmd == 1 || p->cmd == 2 || p->cmd == 3) snprintf(gPinPad, sizeof gPinPad, "%.32s", p->txt);
    return 10000;
}

EXPORTA void FinalizaTransacaoSiTefInterativo(int Confirma, const char *pNumeroCuponFiscal, const char *pDataFiscal,
                                              const char *pHorario)
{
    static Registro r[2000];
    char cupom[64], data[16], hora[16];
    copia(cupom, sizeof cupom, pNumeroCuponFiscal);
    copia(data, sizeof data, pDataFiscal);
    copia(hora, sizeof hora, pHorario);
    int n = leJournal(r, 2000), mudou = 0;
    for (int i = 0; i < n; i++) {
        if (r[i].estado != 'P' || strcmp(r[i].cupom, cupom) || strcmp(r[i].data, data) || strcmp(r[i].hora, hora)) continue;
        r[i].estado = Confirma ? 'C' : 'D';
        mudou = 1;
        if (Confirma && r[i].kind == 'X')
            for (int j = 0; j < n; j++)
                if (r[j].nsu == r[i].ref && r[j].kind != 'X') r[j].estado = 'K';
    }
    if (mudou) gravaJournal(r, n);
}

EXPORTA int EscreveMensagemPermanentePinPad(const char *Mensagem)
{
    char m[64];
    copia(m, sizeof m, Mensagem);
    if (!gConfigurado) return -1;
    if (strlen(m) > 33) return -20;
    snprintf(gPinPad, sizeof gPinPad, "%s", m);
    return 0;
}

/* Entrada: "01", minimum (2), maximum (2), message (32), confirmation (16) */
EXPORTA int ObtemDadoPinPadDiretoEx(const char *ChaveAcesso, const char *Identificador, const char *Entrada, char *Saida)
{
    char e[128], doc[64], min[3] = "", max[3] = "";
    (void)ChaveAcesso; (void)Identificador;
    snprintf(e, sizeof e, "%s", nz(Entrada));
    if (!gConfigurado) return -1;
    if (strlen(e) < 6 || strncmp(e, "01", 2)) return -20;
    memcpy(min, e + 2, 2);
    memcpy(max, e + 4, 2);
    if (!todosDigitos(min) || !todosDigitos(max)) return -20;
    if (!lePinPad(doc, atoi(min), atoi(max))) { if (Saida) Saida[0] = 0; return -2; }
    if (Saida) sprintf(Saida, "00%02d%s", (int)strlen(doc), doc);
    return 0;
}
