-- Tables and views of the APPBASE program (SSP slips) in its SQL Server database (setting
-- DB01NAME, DBSSP). DBMAINContext runs this script, batch by batch at each GO, when it finds the
-- database absent. Columns follow the entity classes in Models; each view adds SEARCH_VALUE, the
-- text that the list forms search.

CREATE TABLE SSP01AKUN (
    RUID nvarchar(50) NOT NULL PRIMARY KEY,
    RSEQNO int IDENTITY(1,1) NOT NULL UNIQUE,
    ADTRL_WKS nvarchar(50) NULL,
    ADTRL_IP nvarchar(50) NULL,
    ADTRL_USR nvarchar(50) NULL,
    ADTRL_PRG nvarchar(50) NULL,
    ADTRL_DT datetime NULL,
    DTA_STS nvarchar(10) NULL,
    KODE_AKUN nvarchar(20) NULL,
    AKUN_PAJAK nvarchar(100) NULL,
    KODE_SETORAN nvarchar(20) NULL,
    JENIS_SETORAN nvarchar(100) NULL,
    KETERANGAN nvarchar(255) NULL
)
GO

CREATE TABLE SSP01WP (
    RUID nvarchar(50) NOT NULL PRIMARY KEY,
    RSEQNO int IDENTITY(1,1) NOT NULL UNIQUE,
    ADTRL_WKS nvarchar(50) NULL,
    ADTRL_IP nvarchar(50) NULL,
    ADTRL_USR nvarchar(50) NULL,
    ADTRL_PRG nvarchar(50) NULL,
    ADTRL_DT datetime NULL,
    DTA_STS nvarchar(10) NULL,
    ID_WP nvarchar(15) NULL,
    NAMA_WP nvarchar(50) NULL,
    NPWP nvarchar(15) NULL,
    ALAMAT_WP nvarchar(150) NULL,
    KOTA_WP nvarchar(20) NULL,
    KODEPOS_WP nvarchar(5) NULL,
    TELP_WP nvarchar(20) NULL,
    TTD_WP nvarchar(50) NULL,
    JABATAN_WP nvarchar(50) NULL,
    KODETELEPON_WP nvarchar(4) NULL,
    KODEFAX_WP nvarchar(4) NULL,
    FAX_WP nvarchar(20) NULL,
    NAMA_OP nvarchar(18) NULL,
    ALAMAT_OP nvarchar(150) NULL
)
GO

CREATE TABLE SSP01SSP (
    RUID nvarchar(50) NOT NULL PRIMARY KEY,
    RSEQNO int IDENTITY(1,1) NOT NULL UNIQUE,
    ADTRL_WKS nvarchar(50) NULL,
    ADTRL_IP nvarchar(50) NULL,
    ADTRL_USR nvarchar(50) NULL,
    ADTRL_PRG nvarchar(50) NULL,
    ADTRL_DT datetime NULL,
    DTA_STS nvarchar(10) NULL,
    WP_RUID nvarchar(50) NULL,
    AKUN_RUID nvarchar(50) NULL,
    ID_SSP nvarchar(15) NULL,
    KODE_AKUN nvarchar(20) NULL,
    AKUN_PAJAK nvarchar(100) NULL,
    KODE_SETORAN nvarchar(20) NULL,
    JENIS_SETORAN nvarchar(100) NULL,
    KETERANGAN nvarchar(255) NULL,
    ID_WP nvarchar(15) NULL,
    NAMA_WP nvarchar(50) NULL,
    NPWP nvarchar(15) NULL,
    ALAMAT_WP nvarchar(150) NULL,
    KOTA_WP nvarchar(20) NULL,
    KODEPOS_WP nvarchar(5) NULL,
    TELP_WP nvarchar(20) NULL,
    TTD_WP nvarchar(50) NULL,
    JABATAN_WP nvarchar(50) NULL,
    KODETELEPON_WP nvarchar(4) NULL,
    KODEFAX_WP nvarchar(4) NULL,
    FAX_WP nvarchar(20) NULL,
    NAMA_OP nvarchar(18) NULL,
    ALAMAT_OP nvarchar(150) NULL,
    JMLPEMBAYARAN decimal(18,2) NULL,
    TERBILANG nvarchar(500) NULL,
    MASAPAJAK int NULL,
    TAHUNPAJAK int NULL,
    TANGGAL datetime NULL,
    TANDATANGAN nvarchar(25) NULL,
    TEMPAT nvarchar(25) NULL,
    KETETAPAN nvarchar(15) NULL,
    NAMAPEMBAYAR nvarchar(50) NULL,
    NPWPPEMBAYAR nvarchar(15) NULL,
    AKUNPAJAK nvarchar(100) NULL,
    PEMBAYARANLAIN nvarchar(100) NULL,
    CURRENCY_RUID nvarchar(50) NULL
)
GO

CREATE TABLE MST01LOV_CITY (
    RUID nvarchar(50) NOT NULL PRIMARY KEY,
    RSEQNO int IDENTITY(1,1) NOT NULL UNIQUE,
    ADTRL_WKS nvarchar(50) NULL,
    ADTRL_IP nvarchar(50) NULL,
    ADTRL_USR nvarchar(50) NULL,
    ADTRL_PRG nvarchar(50) NULL,
    ADTRL_DT datetime NULL,
    DTA_STS nvarchar(10) NULL,
    BP_STS nvarchar(10) NULL,
    LOV_SEQ1 int NULL,
    LOV_SEQ2 int NULL,
    LOV_ID nvarchar(20) NULL,
    LOV_NM nvarchar(100) NULL
)
GO

CREATE TABLE MST01LOV_CNTRY (
    RUID nvarchar(50) NOT NULL PRIMARY KEY,
    RSEQNO int IDENTITY(1,1) NOT NULL UNIQUE,
    ADTRL_WKS nvarchar(50) NULL,
    ADTRL_IP nvarchar(50) NULL,
    ADTRL_USR nvarchar(50) NULL,
    ADTRL_PRG nvarchar(50) NULL,
    ADTRL_DT datetime NULL,
    DTA_STS nvarchar(10) NULL,
    BP_STS nvarchar(10) NULL,
    LOV_SEQ1 int NULL,
    LOV_SEQ2 int NULL,
    LOV_ID nvarchar(20) NULL,
    LOV_NM nvarchar(100) NULL
)
GO

CREATE TABLE MST01LOV_JOBTTL (
    RUID nvarchar(50) NOT NULL PRIMARY KEY,
    RSEQNO int IDENTITY(1,1) NOT NULL UNIQUE,
    ADTRL_WKS nvarchar(50) NULL,
    ADTRL_IP nvarchar(50) NULL,
    ADTRL_USR nvarchar(50) NULL,
    ADTRL_PRG nvarchar(50) NULL,
    ADTRL_DT datetime NULL,
    DTA_STS nvarchar(10) NULL,
    BP_STS nvarchar(10) NULL,
    LOV_SEQ1 int NULL,
    LOV_SEQ2 int NULL,
    LOV_ID nvarchar(20) NULL,
    LOV_NM nvarchar(100) NULL
)
GO

CREATE TABLE MST01LOV_RLGN (
    RUID nvarchar(50) NOT NULL PRIMARY KEY,
    RSEQNO int IDENTITY(1,1) NOT NULL UNIQUE,
    ADTRL_WKS nvarchar(50) NULL,
    ADTRL_IP nvarchar(50) NULL,
    ADTRL_USR nvarchar(50) NULL,
    ADTRL_PRG nvarchar(50) NULL,
    ADTRL_DT datetime NULL,
    DTA_STS nvarchar(10) NULL,
    LOV_SEQ1 int NULL,
    LOV_SEQ2 int NULL,
    LOV_ID nvarchar(20) NULL,
    LOV_NM nvarchar(100) NULL
)
GO

CREATE TABLE MST01LOV_SEX (
    RUID nvarchar(50) NOT NULL PRIMARY KEY,
    RSEQNO int IDENTITY(1,1) NOT NULL UNIQUE,
    ADTRL_WKS nvarchar(50) NULL,
    ADTRL_IP nvarchar(50) NULL,
    ADTRL_USR nvarchar(50) NULL,
    ADTRL_PRG nvarchar(50) NULL,
    ADTRL_DT datetime NULL,
    DTA_STS nvarchar(10) NULL,
    LOV_SEQ1 int NULL,
    LOV_SEQ2 int NULL,
    LOV_ID nvarchar(20) NULL,
    LOV_NM nvarchar(100) NULL
)
GO

CREATE TABLE ORG01DEP (
    RUID nvarchar(50) NOT NULL PRIMARY KEY,
    RSEQNO int IDENTITY(1,1) NOT NULL UNIQUE,
    ADTRL_WKS nvarchar(50) NULL,
    ADTRL_IP nvarchar(50) NULL,
    ADTRL_USR nvarchar(50) NULL,
    ADTRL_PRG nvarchar(50) NULL,
    ADTRL_DT datetime NULL,
    DTA_STS nvarchar(10) NULL,
    KODEDEPARTEMEN nvarchar(20) NULL,
    NAMADEPARTEMEN nvarchar(100) NULL,
    AKTIF nvarchar(10) NULL
)
GO

-- Currencies of the slip (CURRENCY_RUID holds the RUID, the currency code).
CREATE TABLE MST01LOV_CRNCY (
    RUID nvarchar(50) NOT NULL PRIMARY KEY,
    RSEQNO int IDENTITY(1,1) NOT NULL UNIQUE,
    ADTRL_WKS nvarchar(50) NULL,
    ADTRL_IP nvarchar(50) NULL,
    ADTRL_USR nvarchar(50) NULL,
    ADTRL_PRG nvarchar(50) NULL,
    ADTRL_DT datetime NULL,
    DTA_STS nvarchar(10) NULL,
    BP_STS nvarchar(10) NULL,
    LOV_SEQ1 int NULL,
    LOV_SEQ2 int NULL,
    LOV_ID nvarchar(20) NULL,
    LOV_NM nvarchar(100) NULL,
    LOV_SYM nvarchar(5) NULL
)
GO

INSERT INTO MST01LOV_CRNCY (RUID, DTA_STS, LOV_SEQ1, LOV_ID, LOV_NM, LOV_SYM) VALUES
    (N'IDR', N'CREATE', 1, N'IDR', N'Rupiah', N'Rp'),
    (N'USD', N'CREATE', 2, N'USD', N'US Dollar', N'$'),
    (N'SGD', N'CREATE', 3, N'SGD', N'Singapore Dollar', N'S$'),
    (N'AUD', N'CREATE', 4, N'AUD', N'Australian Dollar', N'A$'),
    (N'CAD', N'CREATE', 5, N'CAD', N'Canadian Dollar', N'C$'),
    (N'JPY', N'CREATE', 6, N'JPY', N'Yen', N'¥'),
    (N'DKK', N'CREATE', 7, N'DKK', N'Danish Krone', N'kr'),
    (N'HKD', N'CREATE', 8, N'HKD', N'Hong Kong Dollar', N'HK$'),
    (N'MYR', N'CREATE', 9, N'MYR', N'Ringgit', N'RM'),
    (N'NZD', N'CREATE', 10, N'NZD', N'New Zealand Dollar', N'NZ$'),
    (N'GBP', N'CREATE', 11, N'GBP', N'Pound Sterling', N'£'),
    (N'SEK', N'CREATE', 12, N'SEK', N'Swedish Krona', N'kr'),
    (N'CHF', N'CREATE', 13, N'CHF', N'Swiss Franc', N'Fr'),
    (N'EUR', N'CREATE', 14, N'EUR', N'Euro', N'€'),
    (N'KRW', N'CREATE', 15, N'KRW', N'Won', N'₩')
GO

CREATE VIEW VWSSP01AKUN_INFO AS
SELECT
    A.ADTRL_WKS,
    A.ADTRL_IP,
    A.ADTRL_USR,
    A.ADTRL_PRG,
    A.ADTRL_DT,
    A.RSEQNO,
    A.RUID,
    A.DTA_STS,
    A.KODE_AKUN,
    A.AKUN_PAJAK,
    A.KODE_SETORAN,
    A.JENIS_SETORAN,
    A.KETERANGAN,
    CONCAT(COALESCE(A.KODE_AKUN, ''), ' ', COALESCE(A.AKUN_PAJAK, ''), ' ', COALESCE(A.KODE_SETORAN, ''), ' ', COALESCE(A.JENIS_SETORAN, ''), ' ', COALESCE(A.KETERANGAN, '')) AS SEARCH_VALUE
FROM SSP01AKUN A
GO

CREATE VIEW VWSSP01WP_INFO AS
SELECT
    W.ADTRL_WKS,
    W.ADTRL_IP,
    W.ADTRL_USR,
    W.ADTRL_PRG,
    W.ADTRL_DT,
    W.RSEQNO,
    W.RUID,
    W.DTA_STS,
    W.ID_WP,
    W.NAMA_WP,
    W.NPWP,
    W.ALAMAT_WP,
    W.KOTA_WP,
    W.KODEPOS_WP,
    W.TELP_WP,
    W.TTD_WP,
    W.JABATAN_WP,
    W.KODETELEPON_WP,
    W.KODEFAX_WP,
    W.FAX_WP,
    W.NAMA_OP,
    W.ALAMAT_OP,
    CONCAT(COALESCE(W.NAMA_WP, ''), ' ', COALESCE(W.NPWP, ''), ' ', COALESCE(W.ALAMAT_WP, ''), ' ', COALESCE(W.KOTA_WP, ''), ' ', COALESCE(W.NAMA_OP, ''), ' ', COALESCE(W.ALAMAT_OP, '')) AS SEARCH_VALUE
FROM SSP01WP W
GO

CREATE VIEW VWSSP01SSP_INFO AS
SELECT
    S.ADTRL_WKS,
    S.ADTRL_IP,
    S.ADTRL_USR,
    S.ADTRL_PRG,
    S.ADTRL_DT,
    S.RSEQNO,
    S.RUID,
    S.DTA_STS,
    S.WP_RUID,
    S.AKUN_RUID,
    S.ID_SSP,
    S.KODE_AKUN,
    S.AKUN_PAJAK,
    S.KODE_SETORAN,
    S.JENIS_SETORAN,
    S.KETERANGAN,
    S.ID_WP,
    S.NAMA_WP,
    S.NPWP,
    S.ALAMAT_WP,
    S.KOTA_WP,
    S.KODEPOS_WP,
    S.TELP_WP,
    S.TTD_WP,
    S.JABATAN_WP,
    S.KODETELEPON_WP,
    S.KODEFAX_WP,
    S.FAX_WP,
    S.NAMA_OP,
    S.ALAMAT_OP,
    S.JMLPEMBAYARAN,
    S.TERBILANG,
    S.MASAPAJAK,
    S.TAHUNPAJAK,
    S.TANGGAL,
    S.TANDATANGAN,
    S.TEMPAT,
    S.KETETAPAN,
    S.NAMAPEMBAYAR,
    S.NPWPPEMBAYAR,
    S.AKUNPAJAK,
    S.PEMBAYARANLAIN,
    S.CURRENCY_RUID,
    C.LOV_ID AS CURRENCY_ID,
    C.LOV_NM AS CURRENCY_NM,
    C.LOV_SYM AS CURRENCY_SYM,
    W.ID_WP AS BASE_ID_WP,
    W.NAMA_WP AS BASE_NAMA_WP,
    W.NPWP AS BASE_NPWP,
    W.ALAMAT_WP AS BASE_ALAMAT_WP,
    W.KOTA_WP AS BASE_KOTA_WP,
    W.KODEPOS_WP AS BASE_KODEPOS_WP,
    W.TELP_WP AS BASE_TELP_WP,
    W.TTD_WP AS BASE_TTD_WP,
    W.JABATAN_WP AS BASE_JABATAN_WP,
    W.KODETELEPON_WP AS BASE_KODETELEPON_WP,
    W.KODEFAX_WP AS BASE_KODEFAX_WP,
    W.FAX_WP AS BASE_FAX_WP,
    W.NAMA_OP AS BASE_NAMA_OP,
    W.ALAMAT_OP AS BASE_ALAMAT_OP,
    A.KODE_AKUN AS BASE_KODE_AKUN,
    A.AKUN_PAJAK AS BASE_AKUN_PAJAK,
    A.KODE_SETORAN AS BASE_KODE_SETORAN,
    A.JENIS_SETORAN AS BASE_JENIS_SETORAN,
    A.KETERANGAN AS BASE_KETERANGAN,
    CONCAT(COALESCE(S.ID_SSP, ''), ' ', COALESCE(S.NAMA_WP, ''), ' ', COALESCE(S.NPWP, ''), ' ', COALESCE(S.KODE_AKUN, ''), ' ', COALESCE(S.KODE_SETORAN, ''), ' ', COALESCE(S.JENIS_SETORAN, ''), ' ', COALESCE(S.KETETAPAN, ''), ' ', COALESCE(S.TEMPAT, ''), ' ', COALESCE(S.TANDATANGAN, '')) AS SEARCH_VALUE
FROM SSP01SSP S
LEFT JOIN MST01LOV_CRNCY C ON C.RUID = S.CURRENCY_RUID
LEFT JOIN SSP01WP W ON W.RUID = S.WP_RUID
LEFT JOIN SSP01AKUN A ON A.RUID = S.AKUN_RUID
GO
