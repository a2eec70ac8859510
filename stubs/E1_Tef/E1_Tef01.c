/*
 * Stand-in for E1_Tef01.dll, the terminal (TEF) library that drives the pinpad and the acquirer
 * and answers every call with JSON ({"codigo", "mensagem", "tef": {...}}). Only the functions
 * TEFElgin.vb calls are here, written from what TEFElgin, ElginRetorno, ElginRetornoTEF and
 * ElginRetornoAprovado read. No acquirer is reached: the "card", the "customer" and the "host"
 * are played here, every answer computed from what was sent and from a counter.
 *
 * State files, beside this library: E1_Tef01.seq (last sequencial and last NSU), E1_Tef01.pen
 * (approved operations not yet confirmed, one JSON line each), E1_Tef01.jnl (confirmed ones).
 * Settings (environment): TEF_PINPAD what the customer types on the pinpad (CPF, CNPJ, phone),
 * E1TEF_LIMITE card limit in reais (default 5000,00; above it the card is refused),
 * E1TEF_ESPERA milliseconds the device takes at each message round (default 500).
 * All text answered is plain ASCII.
 */
#define _GNU_SOURCE
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <stdarg.h>
#include <ctype.h>
#include <time.h>
#include <unistd.h>
#include <dlfcn.h>
#include <libgen.h>
#include <arpa/inet.h>
#include <qrencode.h>

#define API __attribute__((visibility("default")))

/* ---------------------------------------------------------------- text buffer and JSON */
typedef struct { char *p; size_t n, cap; } Buf;

static void bCat(Buf *b, const char *s, size_t n)
{
    if (b->n + n + 1 > b->cap) { b->cap = (b->n + n + 1) * 2; b->p = realloc(b->p, b->cap); }
    memcpy(b->p + b->n, s, n);
    b->n += n;
    b->p[b->n] = 0;
}
static void bTxt(Buf *b, const char *s) { bCat(b, s, strlen(s)); }
static void bFmt(Buf *b, const char *fmt, ...)
{
    char s[1024];
    va_list va;
    va_start(va, fmt);
    vsnprintf(s, sizeof s, fmt, va);
    va_end(va);
    bTxt(b, s);
}
static void bLimpa(Buf *b) { b->n = 0; bCat(b, "", 0); }

/* Quoted JSON string. Latin-1 letters arriving as UTF-8 lose their accent, anything else
   outside ASCII becomes '?', so the answer stays plain ASCII. */
static void bJson(Buf *b, const char *s)
{
    static const char *lat = "AAAAAAACEEEEIIIIDNOOOOOxOUUUUYPsaaaaaaaceeeeiiiidnooooo/ouuuuypy";
    const unsigned char *u = (const unsigned char *)(s ? s : "");
    char c[8];
    bTxt(b, "\"");
    for (; *u; u++) {
        if (*u == '"' || *u == '\\') { c[0] = '\\'; c[1] = *u; bCat(b, c, 2); }
        else if (*u == '\n') bTxt(b, "\\n");
        else if (*u == '\r') bTxt(b, "\\r");
        else if (*u < 0x20) continue;
        else if (*u < 0x80) bCat(b, (const char *)u, 1);
        else if ((*u == 0xC3) && u[1] >= 0x80 && u[1] < 0xC0) { bCat(b, lat + (u[1] - 0x80), 1); u++; }
        else if (*u >= 0xC0) { bTxt(b, "?"); while ((u[1] & 0xC0) == 0x80) u++; }
    }
    bTxt(b, "\"");
}
static void bKV(Buf *b, const char *k, const char *v)
{
    if (b->n == 0) bTxt(b, "{");
    else if (b->p[b->n - 1] != '{') bTxt(b, ",");
    bJson(b, k);
    bTxt(b, ":");
    bJson(b, v);
}
static void bKN(Buf *b, const char *k, long v) { char s[24]; snprintf(s, sizeof s, "%ld", v); bKV(b, k, s); }

/* Value of a top-level key of a flat JSON object (string, or bare number); 0 when absent. */
static int jLe(const char *js, const char *k, char *out, size_t max)
{
    size_t lk = strlen(k), n = 0;
    const char *p = js, *q;
    out[0] = 0;
    for (; p && (p = strchr(p, '"')); p++) {
        if (strncmp(p + 1, k, lk) || p[lk + 1] != '"' || (p > js && p[-1] == '\\')) continue;
        for (q = p + lk + 2; isspace((unsigned char)*q); q++) ;
        if (*q != ':') continue;
        for (q++; isspace((unsigned char)*q); q++) ;
        if (*q == '"') {
            for (q++; *q && *q != '"'; q++) {
                char c = *q;
                if (c == '\\' && q[1]) {
                    c = *++q;
                    if (c == 'n') c = '\n';
                    else if (c == 'r') c = '\r';
                    else if (c == 't') c = '\t';
                    else if (c == 'u') { unsigned v = 0; sscanf(q + 1, "%4x", &v); q += 4; c = v < 0x80 ? (char)v : '?'; }
                }
                if (n + 1 < max) out[n++] = c;
            }
        } else {
            for (; *q && *q != ',' && *q != '}' && !isspace((unsigned char)*q); q++)
                if (n + 1 < max) out[n++] = *q;
            if (n == 4 && !strncmp(out, "null", 4)) n = 0;
        }
        out[n] = 0;
        return n > 0;
    }
    return 0;
}
#define LE(js, k, v) jLe(js, k, v, sizeof v)

/* ---------------------------------------------------------------- answers */
static Buf gResp;

static char *resposta(int codigo, const char *mensagem, Buf *tef)
{
    bLimpa(&gResp);
    bFmt(&gResp, "{\"codigo\":%d,\"mensagem\":", codigo);
    bJson(&gResp, mensagem);
    if (tef) { bTxt(&gResp, ",\"tef\":"); bTxt(tef, "}"); bTxt(&gResp, tef->p); }
    bTxt(&gResp, "}");
    return gResp.p;
}
/* A call the library refuses: codigo -1 with its message, also as the tef result. */
static char *erro(const char *mensagem)
{
    static Buf t;
    bLimpa(&t);
    bKV(&t, "retorno", "2");
    bKV(&t, "mensagemResultado", mensagem);
    return resposta(-1, mensagem, &t);
}

/* ---------------------------------------------------------------- state files */
static const char *caminho(const char *ext)
{
    static char dir[1024], p[1100];
    if (!dir[0]) {
        Dl_info di;
        char tmp[1024];
        snprintf(tmp, sizeof tmp, "%s", dladdr((void *)caminho, &di) && di.dli_fname ? di.dli_fname : "./x");
        snprintf(dir, sizeof dir, "%s", dirname(tmp));
    }
    snprintf(p, sizeof p, "%s/E1_Tef01.%s", dir, ext);
    return p;
}
static char *leArquivo(const char *ext)
{
    FILE *f = fopen(caminho(ext), "rb");
    Buf b = {0};
    char s[4096];
    size_t n;
    bCat(&b, "", 0);
    if (f) { while ((n = fread(s, 1, sizeof s, f)) > 0) bCat(&b, s, n); fclose(f); }
    return b.p;
}
static void gravaArquivo(const char *ext, const char *modo, const char *texto)
{
    FILE *f = fopen(caminho(ext), modo);
    if (f) { fputs(texto, f); fclose(f); }
}
static void leContador(long *seq, long *nsu)
{
    char *s = leArquivo("seq");
    *seq = *nsu = 0;
    sscanf(s, "%ld %ld", seq, nsu);
    free(s);
}
static void gravaContador(long seq, long nsu)
{
    char s[64];
    snprintf(s, sizeof s, "%ld %ld\n", seq, nsu);
    gravaArquivo("seq", "w", s);
}
/* Takes out of the pending file the line with this sequencial (any line when seq < 0) and
   returns it (malloc), or NULL. */
static char *retiraPendente(long seq)
{
    char *tudo = leArquivo("pen"), *l, *fim, *achou = NULL, v[24];
    Buf resto = {0};
    bCat(&resto, "", 0);
    for (l = tudo; *l; l = fim) {
        fim = l + strcspn(l, "\n");
        if (*fim) *fim++ = 0;
        if (!achou && *l && (seq < 0 || (LE(l, "sequencial", v) && atol(v) == seq))) achou = strdup(l);
        else if (*l) { bTxt(&resto, l); bTxt(&resto, "\n"); }
    }
    gravaArquivo("pen", "w", resto.p);
    free(tudo);
    free(resto.p);
    return achou;
}

/* ---------------------------------------------------------------- numbers, dates, documents */
/* Amount in cents. Without a separator the text is already in cents (valorTotal of a sale);
   with one, the digits after the last separator are the cents ("12,50", "12.50", "1.234,5"). */
static long centavos(const char *s, int semSeparadorEmReais)
{
    const char *sep = strrchr(s, ','), *p2 = strrchr(s, '.');
    long r = 0, c = 0;
    int nc = 0;
    if (!sep || (p2 && p2 > sep)) sep = p2;
    if (sep && strlen(sep + 1) > 2) sep = NULL;         /* "1.234" is a thousands dot */
    for (const char *p = s; *p && p != sep; p++) if (isdigit((unsigned char)*p)) r = r * 10 + (*p - '0');
    if (sep) for (const char *p = sep + 1; *p && nc < 2; p++) if (isdigit((unsigned char)*p)) { c = c * 10 + (*p - '0'); nc++; }
    if (sep) return r * 100 + (nc == 1 ? c * 10 : c);
    return semSeparadorEmReais ? r * 100 : r;
}
static const char *reais(long cent)
{
    static char s[4][32];
    static int i;
    i = (i + 1) % 4;
    snprintf(s[i], sizeof s[i], "%ld,%02ld", cent / 100, cent % 100);
    return s[i];
}
/* "dd/MM/yy" or "dd/MM/yyyy" to a time at noon; -1 when it is no date. */
static time_t data(const char *s)
{
    struct tm t = {0};
    int d, m, a;
    if (sscanf(s, "%d/%d/%d", &d, &m, &a) != 3) return -1;
    t.tm_mday = d; t.tm_mon = m - 1; t.tm_year = (a < 100 ? a + 2000 : a) - 1900; t.tm_hour = 12; t.tm_isdst = -1;
    time_t r = mktime(&t);
    return (t.tm_mday == d && t.tm_mon == m - 1) ? r : -1;
}
static int soDigitos(const char *s, char *out, size_t max)
{
    size_t n = 0;
    for (; *s; s++) if (isdigit((unsigned char)*s) && n + 1 < max) out[n++] = *s;
    out[n] = 0;
    return (int)n;
}
/* Check digits of a CPF (11 digits) or CNPJ (14): weights run from the right, 2 to 9 for a
   CNPJ and 2 upward for a CPF. */
static int digito(const char *d, int n, int cnpj)
{
    int s = 0;
    for (int i = n - 1, w = 2; i >= 0; i--, w++) { if (cnpj && w > 9) w = 2; s += (d[i] - '0') * w; }
    return s % 11 < 2 ? 0 : 11 - s % 11;
}
static int documentoValido(const char *d, int cnpj)
{
    int n = cnpj ? 12 : 9;
    if ((int)strlen(d) != n + 2 || strspn(d, "0") == strlen(d)) return 0;
    return digito(d, n, cnpj) == d[n] - '0' && digito(d, n + 1, cnpj) == d[n + 1] - '0';
}
static unsigned long hash(const char *s, unsigned long h)
{
    while (*s) h = h * 131 + (unsigned char)*s++;
    return h;
}

/* ---------------------------------------------------------------- session */
static char gIP[64], gTextoPinpad[64], gEstab[128], gLoja[64], gPDV[64];
static int gPorta, gCliente, gConfigurado, gSessao;

static int espera(void)
{
    const char *e = getenv("E1TEF_ESPERA");
    return e && *e ? atoi(e) : 500;
}

/* ---------------------------------------------------------------- transactions */
typedef struct {
    char transacao[16], nsu[12], nsuHost[12], aut[8], bandeira[24], pan[24], tipo[12], forma[16],
         financ[20], predatado[12], provedor[32], cnpj[16], dataHora[24], nsuCanc[12], usuario[40];
    long seq, cent;
    int parcelas;
} Trn;

static void leTrn(const char *l, Trn *t)
{
    char v[32];
    memset(t, 0, sizeof *t);
    LE(l, "transacao", t->transacao); LE(l, "nsuTerminal", t->nsu); LE(l, "nsuTransacao", t->nsuHost);
    LE(l, "codigoAutorizacao", t->aut); LE(l, "nomeBandeira", t->bandeira); LE(l, "panMascarado", t->pan);
    LE(l, "tipoCartao", t->tipo); LE(l, "formaPagamento", t->forma); LE(l, "tipoFinanciamento", t->financ);
    LE(l, "dataPredatado", t->predatado); LE(l, "nomeProvedor", t->provedor); LE(l, "cnpjCredenciadora", t->cnpj);
    LE(l, "dataHoraTransacao", t->dataHora); LE(l, "nsuCancelado", t->nsuCanc);
    LE(l, "operadorAdm", t->usuario);
    if (LE(l, "sequencial", v)) t->seq = atol(v);
    if (LE(l, "valorTotal", v)) t->cent = atol(v);
    if (LE(l, "numeroParcelas", v)) t->parcelas = atoi(v);
}

static void via(Buf *c, const Trn *t, const char *nomeVia)
{
    int pix = !strcmp(t->transacao, "PIX");
    bLimpa(c);
    bFmt(c, "%s\nLOJA %s  PDV %s\n%s\n%s\n", gEstab, gLoja, gPDV, t->transacao, nomeVia);
    if (pix) bFmt(c, "PIX  PSP %s\n", t->provedor);
    else bFmt(c, "%s %s %s\n%s\n", t->bandeira, t->tipo, t->forma, t->pan);
    bFmt(c, "VALOR: R$ %s\n", reais(t->cent));
    if (t->parcelas > 1) bFmt(c, "PARCELAS: %d  FINANC.: %s\n", t->parcelas, t->financ);
    if (t->predatado[0]) bFmt(c, "PRE-DATADO PARA: %s\n", t->predatado);
    if (t->nsuCanc[0]) bFmt(c, "NSU ORIGINAL: %s\nOPERADOR: %s\n", t->nsuCanc, t->usuario);
    bFmt(c, "NSU: %s  AUT: %s\nNSU HOST: %s\n%s\n", t->nsu, t->aut, t->nsuHost, t->dataHora);
    if (!pix) bFmt(c, "%s  CNPJ %s\n", t->provedor, t->cnpj);
    if (!strcmp(t->transacao, "VENDA") && strstr(nomeVia, "CLIENTE")) bTxt(c, "TRANSACAO AUTORIZADA COM SENHA\n");
}

/* The tef object of an ended operation (both receipts included). */
static void tefTrn(Buf *b, const Trn *t, const char *retorno, const char *mensagem, const char *prefixoVia)
{
    Buf c = {0};
    char s[64];
    bLimpa(b);
    bKV(b, "retorno", retorno); bKN(b, "sequencial", t->seq); bKV(b, "mensagemResultado", mensagem);
    bKV(b, "transacao", t->transacao); bKV(b, "nsuTerminal", t->nsu); bKV(b, "nsuTransacao", t->nsuHost);
    bKV(b, "codigoAutorizacao", t->aut); bKV(b, "nomeBandeira", t->bandeira); bKV(b, "panMascarado", t->pan);
    bKV(b, "tipoCartao", t->tipo); bKV(b, "formaPagamento", t->forma); bKV(b, "tipoFinanciamento", t->financ);
    bKN(b, "numeroParcelas", t->parcelas); bKV(b, "dataHoraTransacao", t->dataHora);
    bKV(b, "nomeProvedor", t->provedor); bKV(b, "cnpjCredenciadora", t->cnpj); bKN(b, "valorTotal", t->cent);
    bKV(b, "nomeEstabelecimento", gEstab); bKV(b, "loja", gLoja); bKV(b, "identificadorPontoCaptura", gPDV);
    if (t->predatado[0]) bKV(b, "dataPredatado", t->predatado);
    if (t->nsuCanc[0]) { bKV(b, "nsuCancelado", t->nsuCanc); bKV(b, "operadorAdm", t->usuario); }
    snprintf(s, sizeof s, "%sVIA CLIENTE", prefixoVia);
    via(&c, t, s); bKV(b, "comprovanteDiferenciadoPortador", c.p);
    snprintf(s, sizeof s, "%sVIA ESTABELECIMENTO", prefixoVia);
    via(&c, t, s); bKV(b, "comprovanteDiferenciadoLoja", c.p);
    free(c.p);
}

/* A new NSU and everything the host hands back for it, made from the NSU, the value and the
   time. Brand, card and acquirer rotate with the NSU. */
static void autoriza(Trn *t)
{
    static const char *band[] = {"VISA", "MASTERCARD", "ELO", "HIPERCARD"}, *bin[] = {"4", "5", "6363", "6062"};
    static const char *adq[] = {"ALFA PAGAMENTOS", "BETA CREDENCIADORA", "GAMA ADQUIRENCIA"};
    long seq, nsu;
    time_t agora = time(NULL);
    char s[40], d[16];
    int b, a;
    leContador(&seq, &nsu);
    nsu++;
    gravaContador(seq, nsu);
    b = (int)(nsu % 4);
    a = (int)(nsu % 3);
    snprintf(t->nsu, sizeof t->nsu, "%06ld", nsu);
    snprintf(t->nsuHost, sizeof t->nsuHost, "%09ld", (nsu * 7919 + t->cent + (long)(agora % 86400)) % 1000000000L);
    unsigned long h = hash(t->nsu, (unsigned long)t->cent) ^ (unsigned long)agora;
    for (int i = 0; i < 6; i++, h /= 36) t->aut[i] = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ"[h % 36];
    strftime(t->dataHora, sizeof t->dataHora, "%d/%m/%Y %H:%M:%S", localtime(&agora));
    if (t->provedor[0]) return;                    /* a cancellation keeps the original's */
    snprintf(t->provedor, sizeof t->provedor, "%s", adq[a]);
    snprintf(d, 13, "%08lu0001", hash(adq[a], 7) % 90000000UL + 10000000UL);
    d[12] = '0' + digito(d, 12, 1); d[13] = 0;
    d[13] = '0' + digito(d, 13, 1); d[14] = 0;
    snprintf(t->cnpj, sizeof t->cnpj, "%s", d);
    if (t->bandeira[0]) return;                    /* PIX */
    snprintf(t->bandeira, sizeof t->bandeira, "%s", band[b]);
    snprintf(s, 7, "%s%06lu", bin[b], (nsu * 104729UL) % 1000000UL);
    snprintf(t->pan, sizeof t->pan, "%s******%04ld", s, (nsu * 37 + t->cent) % 10000);
}

/* ---------------------------------------------------------------- the operation under way */
enum { OP_VENDA = 1, OP_PIX, OP_ADM };
static struct {
    int tipo, adm, passo, coleta;
    char pergunta[40], opcoes[80], aviso[40];
    char nsu[24], data[12], senha[40];
    long centCanc;
    Trn t;
} gOp;

static Buf gTef;

static void tefColeta(void)
{
    bLimpa(&gTef);
    bKV(&gTef, "automacao_coleta_retorno", "0");
    bKN(&gTef, "automacao_coleta_sequencial", ++gOp.coleta);
    bKN(&gTef, "sequencial", gOp.t.seq);
}
/* A round that only shows a message (a QR code too: "QRCODE;<hex of a BMP>"). */
static char *mensagem(const char *texto)
{
    gOp.pergunta[0] = 0;
    tefColeta();
    bKV(&gTef, "mensagemResultado", texto);
    return resposta(0, "Coleta em andamento", &gTef);
}
/* A round that asks the operator: a field (no options) or a menu (options split by ';'). */
static char *pergunta(const char *chave, const char *texto, const char *tipo, const char *mascara, const char *opcoes)
{
    char m[200];
    snprintf(gOp.pergunta, sizeof gOp.pergunta, "%s", chave);
    snprintf(gOp.opcoes, sizeof gOp.opcoes, "%s", opcoes);
    snprintf(m, sizeof m, "%s%s", gOp.aviso, texto);
    gOp.aviso[0] = 0;
    tefColeta();
    bKV(&gTef, "mensagemResultado", m);
    bKV(&gTef, "automacao_coleta_mensagem", m);
    bKV(&gTef, "automacao_coleta_palavra_chave", chave);
    bKV(&gTef, "automacao_coleta_tipo", tipo);
    if (*mascara) bKV(&gTef, "automacao_coleta_mascara", mascara);
    if (*opcoes) bKV(&gTef, "automacao_coleta_opcao", opcoes);
    return resposta(0, "Coleta em andamento", &gTef);
}
/* The operation ends without a transaction (refused, or cancelled by the operator): the
   collection ends with 9 and the reason, which the automation shows. */
static char *nega(const char *motivo)
{
    bLimpa(&gTef);
    bKV(&gTef, "automacao_coleta_retorno", "9");
    bKN(&gTef, "sequencial", gOp.t.seq);
    bKV(&gTef, "mensagemResultado", motivo);
    gOp.tipo = 0;
    return resposta(0, motivo, &gTef);
}
/* Approved and waiting for ConfirmarOperacaoTEF: kept in the pending file meanwhile. */
static char *aprova(const char *mensagemResultado)
{
    autoriza(&gOp.t);
    tefTrn(&gTef, &gOp.t, "0", mensagemResultado, "");
    bTxt(&gTef, "}\n");
    gravaArquivo("pen", "a", gTef.p);
    gTef.p[gTef.n -= 2] = 0;
    gOp.tipo = 0;
    return resposta(0, mensagemResultado, &gTef);
}

static char *proximoVenda(void)
{
    long limite;
    const char *e = getenv("E1TEF_LIMITE");
    if (gOp.passo == 0) { gOp.passo = 1; return mensagem("Aproxime, insira ou passe o cartao na leitora"); }
    if (!gOp.t.tipo[0]) return pergunta("transacao_tipo_cartao", "Tipo de cartao", "A", "", "Credito;Debito;Pre-datado");
    if (!strcmp(gOp.t.forma, "PRE-DATADO") && !gOp.t.predatado[0])
        return pergunta("transacao_data_predatado", "Data do pre-datado", "D", "dd/MM/yy", "");
    if (!gOp.t.forma[0]) return pergunta("transacao_pagamento", "Forma de Pagamento", "A", "", "A vista;Parcelado");
    if (!strcmp(gOp.t.forma, "PARCELADO")) {
        if (!gOp.t.financ[0]) return pergunta("transacao_financiado", "Financiado pelo", "A", "", "Estabelecimento;Administradora");
        if (!gOp.t.parcelas) return pergunta("transacao_parcelas", "Parcelas", "N", "", "2;3;4;5;6;7;8;9;10;11;12");
    }
    if (gOp.passo == 1) { gOp.passo = 2; return mensagem("Digite a senha no pinpad"); }
    if (gOp.passo == 2) { gOp.passo = 3; return mensagem("Transacao em andamento, aguarde"); }
    limite = centavos(e && *e ? e : "5000,00", 1);
    if (gOp.t.cent > limite)
        return nega(strcmp(gOp.t.tipo, "CREDITO") ? "TRANSACAO NEGADA - SALDO INSUFICIENTE" : "TRANSACAO NEGADA - LIMITE INSUFICIENTE");
    if (!gOp.t.parcelas) gOp.t.parcelas = 1;
    return aprova("TRANSACAO APROVADA");
}

static char *proximoPix(void)
{
    if (gOp.passo == 0) { gOp.passo = 1; return mensagem("Gerando QR Code PIX, aguarde"); }
    if (gOp.passo <= 6) {
        /* The code the customer's bank reads: who is paid, which charge and how much. */
        char txt[256];
        Buf m = {0};
        QRcode *q;
        snprintf(txt, sizeof txt, "PIX;%s;LOJA %s;PDV %s;TXID E1%08ld%06ld;VALOR %s", gEstab, gLoja, gPDV,
                 gOp.t.seq, gOp.t.cent % 1000000, reais(gOp.t.cent));
        q = QRcode_encodeString(txt, 0, QR_ECLEVEL_M, QR_MODE_8, 1);
        if (!q) return nega("Falha ao gerar o QR Code");
        int w = q->width + 8, esc = 300 / w < 1 ? 1 : 300 / w, lado = w * esc, linha = (lado + 31) / 32 * 4;
        size_t tam = 62 + (size_t)linha * lado;
        unsigned char *bmp = calloc(tam, 1);
        unsigned int cab[] = {(unsigned)tam, 0, 62, 40, (unsigned)lado, (unsigned)lado, 1 | 1 << 16, 0,
                              (unsigned)(linha * lado), 2835, 2835, 2, 0, 0, 0xFFFFFF};
        bmp[0] = 'B'; bmp[1] = 'M';
        for (int i = 0; i < 15; i++) for (int k = 0; k < 4; k++) bmp[2 + i * 4 + k] = (unsigned char)(cab[i] >> (8 * k));
        for (int y = 0; y < lado; y++)
            for (int x = 0; x < lado; x++) {
                int mx = x / esc - 4, my = y / esc - 4;
                int escuro = mx >= 0 && my >= 0 && mx < q->width && my < q->width && (q->data[my * q->width + mx] & 1);
                if (!escuro) bmp[62 + (size_t)(lado - 1 - y) * linha + x / 8] |= (unsigned char)(0x80 >> (x % 8));
            }
        QRcode_free(q);
        bTxt(&m, "QRCODE;");
        for (size_t i = 0; i < tam; i++) bFmt(&m, "%02X", bmp[i]);
        free(bmp);
        gOp.passo++;
        char *r = mensagem(m.p);
        free(m.p);
        return r;
    }
    return aprova("PAGAMENTO PIX RECEBIDO");
}

static char *proximoAdm(void)
{
    if (gOp.adm == 0)
        return pergunta("transacao", "Operacao administrativa", "A", "",
                        "Administracao Cancelar;Administracao Pendencia;Administracao Reimpressao");
    if (gOp.adm == 1) {
        char *jnl, *l, *fim, *orig = NULL, v[24], d[12];
        int cancelada = 0;
        Trn t;
        if (!gOp.nsu[0]) return pergunta("transacao_nsu", "Informe o NSU da transacao", "N", "", "");
        if (!gOp.centCanc) return pergunta("transacao_valor", "Informe o valor da transacao", "N", ".##", "");
        if (!gOp.data[0]) return pergunta("transacao_data", "Informe a data da transacao", "D", "dd/MM/yy", "");
        if (!gOp.senha[0]) return pergunta("transacao_administracao_senha", "Senha do administrador", "A", "", "");
        if (gOp.passo == 0) { gOp.passo = 1; return mensagem("Cancelando transacao, aguarde"); }
        jnl = leArquivo("jnl");
        for (l = jnl; *l; l = fim) {
            fim = l + strcspn(l, "\n");
            if (*fim) *fim++ = 0;
            if (LE(l, "nsuCancelado", v)) cancelada |= atol(v) == atol(gOp.nsu);
            else if (LE(l, "nsuTerminal", v) && atol(v) == atol(gOp.nsu)) orig = l;
        }
        if (orig) leTrn(orig, &t);
        free(jnl);
        if (!orig) return nega("TRANSACAO NAO ENCONTRADA");
        if (cancelada) return nega("TRANSACAO JA CANCELADA");
        if (t.cent != gOp.centCanc) return nega("VALOR NAO CONFERE COM A TRANSACAO");
        snprintf(d, sizeof d, "%.6s%.2s", t.dataHora, t.dataHora + 8);
        if (data(d) != data(gOp.data)) return nega("DATA NAO CONFERE COM A TRANSACAO");
        t.seq = gOp.t.seq;
        snprintf(t.nsuCanc, sizeof t.nsuCanc, "%s", t.nsu);
        snprintf(t.usuario, sizeof t.usuario, "%s", gOp.t.usuario);
        snprintf(t.transacao, sizeof t.transacao, "CANCELAMENTO");
        gOp.t = t;
        return aprova("CANCELAMENTO APROVADO");
    }
    if (gOp.passo == 0) {
        gOp.passo = 1;
        return mensagem(gOp.adm == 2 ? "Verificando transacoes pendentes" : "Reimpressao do ultimo comprovante");
    }
    if (gOp.adm == 2) {
        char *l, m[80];
        int n = 0;
        while ((l = retiraPendente(-1))) { n++; free(l); }
        snprintf(m, sizeof m, n ? "%d TRANSACAO(OES) PENDENTE(S) DESFEITA(S)" : "NAO HA TRANSACOES PENDENTES", n);
        bLimpa(&gTef);
        bKV(&gTef, "retorno", "1");
        bKN(&gTef, "sequencial", gOp.t.seq);
        bKV(&gTef, "mensagemResultado", m);
        gOp.tipo = 0;
        return resposta(0, m, &gTef);
    } else {
        char *jnl = leArquivo("jnl"), *l = jnl + strlen(jnl);
        Trn t;
        while (l > jnl && l[-1] == '\n') *--l = 0;
        while (l > jnl && l[-1] != '\n') l--;
        if (!*l) { free(jnl); return nega("NAO HA COMPROVANTE PARA REIMPRIMIR"); }
        leTrn(l, &t);
        free(jnl);
        t.seq = gOp.t.seq;
        tefTrn(&gTef, &t, "1", "REIMPRESSAO", "REIMPRESSAO - ");
        gOp.tipo = 0;
        return resposta(0, "REIMPRESSAO", &gTef);
    }
}

static char *proximo(void)
{
    return gOp.tipo == OP_VENDA ? proximoVenda() : gOp.tipo == OP_PIX ? proximoPix() : proximoAdm();
}

/* Is the answer one of the menu's options? */
static int opcao(const char *r)
{
    char o[80], *p;
    snprintf(o, sizeof o, "%s", gOp.opcoes);
    for (p = strtok(o, ";"); p; p = strtok(NULL, ";")) if (!strcasecmp(p, r)) return 1;
    return 0;
}

/* The operator's (or the automation's) answer to the open question; 0 asks again. */
static int responde(const char *r)
{
    const char *k = gOp.pergunta;
    char d[24];
    if (*gOp.opcoes && !opcao(r)) return strcmp(k, "transacao_parcelas") ? 0 : -1;
    if (!strcmp(k, "transacao_tipo_cartao")) {
        snprintf(gOp.t.tipo, sizeof gOp.t.tipo, "%s", strcasecmp(r, "Credito") ? "DEBITO" : "CREDITO");
        snprintf(gOp.t.forma, sizeof gOp.t.forma, "%s", strcasecmp(r, "Credito") == 0 ? "" : strcasecmp(r, "Debito") ? "PRE-DATADO" : "A VISTA");
    } else if (!strcmp(k, "transacao_data_predatado")) {
        time_t t = data(r), hoje = time(NULL);
        if (t < hoje || t > hoje + 90 * 86400L) { snprintf(gOp.aviso, sizeof gOp.aviso, "Data invalida. "); return 0; }
        strftime(gOp.t.predatado, sizeof gOp.t.predatado, "%d/%m/%y", localtime(&t));
    } else if (!strcmp(k, "transacao_pagamento")) {
        snprintf(gOp.t.forma, sizeof gOp.t.forma, "%s", strcasecmp(r, "Parcelado") ? "A VISTA" : "PARCELADO");
    } else if (!strcmp(k, "transacao_financiado")) {
        snprintf(gOp.t.financ, sizeof gOp.t.financ, "%s", strcasecmp(r, "Estabelecimento") ? "ADMINISTRADORA" : "ESTABELECIMENTO");
    } else if (!strcmp(k, "transacao_parcelas")) {
        gOp.t.parcelas = atoi(r);
    } else if (!strcmp(k, "transacao")) {
        gOp.adm = !strcasecmp(r, "Administracao Cancelar") ? 1 : !strcasecmp(r, "Administracao Pendencia") ? 2 : 3;
    } else if (!strcmp(k, "transacao_nsu")) {
        if (!soDigitos(r, d, sizeof d) || strlen(d) != strlen(r)) { snprintf(gOp.aviso, sizeof gOp.aviso, "NSU invalido. "); return 0; }
        snprintf(gOp.nsu, sizeof gOp.nsu, "%s", d);
    } else if (!strcmp(k, "transacao_valor")) {
        if ((gOp.centCanc = centavos(r, 1)) <= 0) { snprintf(gOp.aviso, sizeof gOp.aviso, "Valor invalido. "); return 0; }
    } else if (!strcmp(k, "transacao_data")) {
        if (data(r) < 0) { snprintf(gOp.aviso, sizeof gOp.aviso, "Data invalida. "); return 0; }
        snprintf(gOp.data, sizeof gOp.data, "%s", r);
    } else if (!strcmp(k, "transacao_administracao_senha")) {
        if (!*r) return 0;
        snprintf(gOp.senha, sizeof gOp.senha, "%s", r);
    }
    return 1;
}

/* First call (novaTransacao) or a collection round of the operation under way. */
static char *operacao(int tipo, int codigo, const char *dados, int nova)
{
    char v[256];
    if (!gSessao) return erro("Operacao TEF nao iniciada (IniciarOperacaoTEF)");
    if (!nova && gOp.tipo != tipo) return erro("Nenhuma operacao deste tipo em andamento");
    if (nova) {
        long seq, nsu;
        leContador(&seq, &nsu);
        memset(&gOp, 0, sizeof gOp);
        if (LE(dados, "sequencial", v)) {
            if (atol(v) <= seq) return erro("Sequencial ja utilizado");
            seq = atol(v);
        } else seq++;
        gravaContador(seq, nsu);
        gOp.tipo = tipo;
        gOp.t.seq = seq;
        if (LE(dados, "valorTotal", v)) gOp.t.cent = centavos(v, 0);
        if (tipo == OP_VENDA) {
            snprintf(gOp.t.transacao, sizeof gOp.t.transacao, "VENDA");
            if (codigo == 1) snprintf(gOp.t.tipo, sizeof gOp.t.tipo, "CREDITO");
            if (codigo == 2) { snprintf(gOp.t.tipo, sizeof gOp.t.tipo, "DEBITO"); snprintf(gOp.t.forma, sizeof gOp.t.forma, "A VISTA"); }
        } else if (tipo == OP_PIX) {
            snprintf(gOp.t.transacao, sizeof gOp.t.transacao, "PIX");
            snprintf(gOp.t.bandeira, sizeof gOp.t.bandeira, "PIX");
            snprintf(gOp.t.forma, sizeof gOp.t.forma, "PIX");
            gOp.t.parcelas = 1;
        } else {
            if (codigo < 0 || codigo > 3) return nega("Operacao administrativa invalida");
            gOp.adm = codigo;
            gOp.centCanc = gOp.t.cent;
            gOp.t.cent = 0;
            if (LE(dados, "nsuTerminal", v)) soDigitos(v, gOp.nsu, sizeof gOp.nsu);
            if (LE(dados, "transacao_data", v) && data(v) >= 0) snprintf(gOp.data, sizeof gOp.data, "%s", v);
        }
    }
    if (tipo == OP_ADM) {
        if (LE(dados, "admUsuario", v)) snprintf(gOp.t.usuario, sizeof gOp.t.usuario, "%s", v);
        if (LE(dados, "admSenha", v)) snprintf(gOp.senha, sizeof gOp.senha, "%s", v);
    }
    if (nova) return tipo != OP_ADM && gOp.t.cent <= 0 ? nega("Valor da transacao invalido") : proximo();
    LE(dados, "automacao_coleta_retorno", v);
    if (!strcmp(v, "9")) return nega("OPERACAO CANCELADA PELO OPERADOR");
    LE(dados, "automacao_coleta_sequencial", v);
    if (atol(v) != gOp.coleta) return nega("Sequencia de coleta invalida");
    if (gOp.pergunta[0]) {
        LE(dados, "automacao_coleta_informacao", v);
        if (responde(v) < 0) return nega("QUANTIDADE DE PARCELAS INVALIDA");
    } else usleep(espera() * 1000);
    return proximo();
}

/* ---------------------------------------------------------------- exported functions */
API char *SetClientTCP(const char *ip, int porta)
{
    struct in_addr a;
    char m[128];
    if (!ip || inet_pton(AF_INET, ip, &a) != 1 || porta <= 0 || porta > 65535) {
        gCliente = 0;
        return resposta(-1, "Endereco ou porta do servidor TEF invalido", NULL);
    }
    snprintf(gIP, sizeof gIP, "%s", ip);
    gPorta = porta;
    gCliente = 1;
    snprintf(m, sizeof m, "Servidor TEF %s:%d", gIP, gPorta);
    return resposta(0, m, NULL);
}

API char *ConfigurarDadosPDV(const char *textoPinpad, const char *versaoAC, const char *nomeEstabelecimento,
                             const char *loja, const char *identificadorPontoCaptura)
{
    snprintf(gTextoPinpad, sizeof gTextoPinpad, "%s %s", textoPinpad ? textoPinpad : "", versaoAC ? versaoAC : "");
    snprintf(gEstab, sizeof gEstab, "%s", nomeEstabelecimento ? nomeEstabelecimento : "");
    snprintf(gLoja, sizeof gLoja, "%s", loja ? loja : "");
    snprintf(gPDV, sizeof gPDV, "%s", identificadorPontoCaptura ? identificadorPontoCaptura : "");
    gConfigurado = 1;
    return resposta(0, "Dados do PDV configurados", NULL);
}

API char *IniciarOperacaoTEF(const char *dadosCaptura)
{
    long seq, nsu;
    (void)dadosCaptura;
    if (!gCliente || !gConfigurado) return resposta(-1, "Servidor TEF e dados do PDV nao configurados", NULL);
    gSessao = 1;
    leContador(&seq, &nsu);
    bLimpa(&gTef);
    bKV(&gTef, "retorno", "1");
    bKN(&gTef, "sequencial", seq);
    bKV(&gTef, "mensagemResultado", "Operacao TEF iniciada");
    return resposta(0, "Operacao TEF iniciada", &gTef);
}

API char *FinalizarOperacaoTEF(int id)
{
    (void)id;
    gSessao = 0;
    gOp.tipo = 0;
    return resposta(0, "Operacao TEF finalizada", NULL);
}

API char *RealizarPagamentoTEF(int codigoOperacao, const char *dadosCaptura, int novaTransacao)
{
    return operacao(OP_VENDA, codigoOperacao, dadosCaptura ? dadosCaptura : "", novaTransacao);
}

API char *RealizarPixTEF(const char *dadosCaptura, int novaTransacao)
{
    return operacao(OP_PIX, 0, dadosCaptura ? dadosCaptura : "", novaTransacao);
}

API char *RealizarAdmTEF(int codigoOperacao, const char *dadosCaptura, int novaTransacao)
{
    return operacao(OP_ADM, codigoOperacao, dadosCaptura ? dadosCaptura : "", novaTransacao);
}

/* acao 1 confirms (the transaction goes to the journal); any other value undoes it. */
API char *ConfirmarOperacaoTEF(int id, int acao)
{
    char *l = retiraPendente(id), m[80];
    bLimpa(&gTef);
    if (!l) {
        snprintf(m, sizeof m, "Nenhuma transacao pendente com o sequencial %d", id);
        bKV(&gTef, "retorno", "2");
    } else {
        if (acao == 1) { gravaArquivo("jnl", "a", l); gravaArquivo("jnl", "a", "\n"); }
        snprintf(m, sizeof m, acao == 1 ? "Transacao %d confirmada" : "Transacao %d desfeita", id);
        bKV(&gTef, "retorno", "1");
        free(l);
    }
    bKN(&gTef, "sequencial", id);
    bKV(&gTef, "mensagemResultado", m);
    return resposta(0, m, &gTef);
}

/* tipoColeta 2 CPF, 3 CNPJ, 4 phone: what the customer typed (TEF_PINPAD). */
API char *RealizarColetaPinPad(int tipoColeta, int confirmar)
{
    const char *e = getenv("TEF_PINPAD"), *nome = tipoColeta == 3 ? "CNPJ" : tipoColeta == 4 ? "Telefone" : "CPF";
    char d[32], m[80];
    int n;
    (void)confirmar;
    if (!gSessao) return resposta(-1, "Operacao TEF nao iniciada (IniciarOperacaoTEF)", NULL);
    if (tipoColeta < 2 || tipoColeta > 4) return resposta(-1, "Tipo de coleta invalido", NULL);
    usleep(espera() * 1000);                       /* the customer types on the pinpad */
    n = soDigitos(e ? e : "", d, sizeof d);
    if (!n) return resposta(-1, "Nada foi digitado no pinpad", NULL);
    if ((tipoColeta == 4 && (n < 10 || n > 11)) || (tipoColeta != 4 && !documentoValido(d, tipoColeta == 3))) {
        snprintf(m, sizeof m, "%s digitado no pinpad invalido", nome);
        return resposta(-1, m, NULL);
    }
    snprintf(m, sizeof m, "%s capturado no pinpad", nome);
    bLimpa(&gTef);
    bKV(&gTef, "retorno", "1");
    bKV(&gTef, "resultadoCapturaPinPad", d);
    bKV(&gTef, "mensagemResultado", m);
    return resposta(0, m, &gTef);
}

/* "{}" when nothing is pending; otherwise the oldest approved operation never confirmed. */
API char *RecuperarOperacaoTEF(const char *dadosCaptura)
{
    char *l = leArquivo("pen"), *fim = strchr(l, '\n');
    (void)dadosCaptura;
    bLimpa(&gResp);
    if (!fim) bTxt(&gResp, "{}");
    else {
        *fim = 0;
        bTxt(&gResp, "{\"codigo\":0,\"mensagem\":\"Operacao pendente recuperada\",\"tef\":");
        bTxt(&gResp, l);
        bTxt(&gResp, "}");
    }
    free(l);
    return gResp.p;
}
