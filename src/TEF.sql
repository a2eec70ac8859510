-- Tables and columns the TEF library reads and writes (plain SQLite DDL).
CREATE TABLE TEFTransacao (
    Controle TEXT NOT NULL,
    ControleOrigem TEXT,
    CodigoBandeira TEXT,
    NomeBandeira TEXT,
    CodigoModalidade TEXT,
    NomeModalidade TEXT,
    NomeInstituicao TEXT,
    CNPJCredenciadoraNFCe TEXT,
    BandeiraNFCe TEXT,
    NumeroAutorizacaoNFCe TEXT,
    NumeroParcelas TEXT,
    DataPreDatado TEXT,
    PrimeiraParcelaAVisa TEXT,
    IntervaloDias TEXT,
    MesFechadoParcela TEXT,
    DataHoraTransacao DATETIME,
    Valor NUMERIC(15,2),
    NSU TEXT,
    NSUAutorizador TEXT,
    CodigoAutorizadora TEXT,
    Filial INTEGER,
    Terminal INTEGER,
    NumeroLogico TEXT,
    NumeroControle TEXT,
    NSUCancelamento NUMERIC(20,0),
    NSUAutorizadorCancelamento TEXT,
    DataHoraCancelamento DATETIME,
    NumeroControleCancelamento TEXT,
    Alterado INTEGER,
    DataAlt DATETIME,
    DataTransmissao DATETIME,
    OperadorAlt INTEGER,
    StatusSincronizacao INTEGER,
    PrimeiraVia TEXT,
    SegundaVia TEXT,
    CancelamentoPrimeiraVia TEXT,
    CancelamentoSegundaVia TEXT,
    Origem INTEGER,
    ValorPixTroco NUMERIC(15,2),
    Bin TEXT,
    Ultimos4Digitos TEXT
);
CREATE TABLE ConfigRelatorio (
    Chave TEXT NOT NULL PRIMARY KEY COLLATE NOCASE,
    Dado TEXT
);
CREATE TABLE Operador (
    Codigo INTEGER NOT NULL PRIMARY KEY,
    Nome TEXT,
    Senha TEXT,
    Inativo INTEGER NOT NULL DEFAULT 0
);
CREATE TABLE LogDranolix (
    Controle INTEGER PRIMARY KEY AUTOINCREMENT,
    Filial INTEGER,
    Data DATETIME,
    ECF INTEGER,
    Obs TEXT,
    ControleMovto TEXT,
    ControleDoItem TEXT,
    Motivo TEXT,
    DataAlt DATETIME,
    OperadorAlt INTEGER
);
CREATE TABLE Movimento (
    Controle TEXT NOT NULL PRIMARY KEY,
    Nota INTEGER
);
CREATE TABLE MovimentoCondicaoPgto (
    Controle TEXT NOT NULL PRIMARY KEY,
    ItemControle TEXT
);
