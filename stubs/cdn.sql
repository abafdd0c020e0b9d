-- Stand-in for the ERP's SQL Server payroll database (schema CDN), in PostgreSQL: the tables and
-- columns the program and the COM stand-in use, a few dictionary rows, and the T-SQL helpers
-- (string +, isnull, format, year, month) the program's SQL calls. Loaded by stubs/cdn-db.
DROP SCHEMA IF EXISTS cdn CASCADE;
CREATE SCHEMA cdn;
SET search_path = cdn, public;

CREATE TABLE cdn.DefinicjeStref (DST_DstId serial PRIMARY KEY, DST_Akronim varchar(20) NOT NULL, DST_Nazwa varchar(50) NOT NULL);
CREATE TABLE cdn.TypNieobec (TNB_TnbId serial PRIMARY KEY, TNB_Akronim varchar(20) NOT NULL, TNB_Nazwa varchar(50) NOT NULL, TNB_Nieaktywny int NOT NULL DEFAULT 0);
CREATE TABLE cdn.Pracownicy (PRA_PraId serial PRIMARY KEY, PRA_Kod varchar(20) NOT NULL);
CREATE TABLE cdn.Pracidx (PRI_PraId int PRIMARY KEY, PRI_Kod varchar(20) NOT NULL, PRI_Nazwisko varchar(40) NOT NULL, PRI_Imie1 varchar(30) NOT NULL);
CREATE TABLE cdn.PracEtaty (PRE_PreId serial PRIMARY KEY, PRE_PraId int NOT NULL, PRE_Kod varchar(20) NOT NULL, PRE_Nazwisko varchar(40) NOT NULL,
  PRE_Imie1 varchar(30) NOT NULL, PRE_Imie2 varchar(30) NOT NULL DEFAULT '', PRE_DataUr timestamp, PRE_DataOd timestamp NOT NULL DEFAULT '1900-01-01',
  PRE_DataDo timestamp NOT NULL DEFAULT '2999-12-31', PRE_ETAStawka numeric(15,2) NOT NULL DEFAULT 0);
CREATE TABLE cdn.PracPracaDni (PPR_PprId serial PRIMARY KEY, PPR_PraId int NOT NULL, PPR_Data timestamp NOT NULL, PPR_OpeZalId int, PPR_StaZalId int,
  PPR_TS_Zal timestamp, PPR_OpeModId int, PPR_StaModId int, PPR_TS_Mod timestamp, PPR_Zrodlo int);
CREATE TABLE cdn.PracPracaDniGodz (PGR_PgrId serial PRIMARY KEY, PGR_PprId int NOT NULL, PGR_Lp int NOT NULL, PGR_OdGodziny timestamp NOT NULL,
  PGR_DoGodziny timestamp NOT NULL, PGR_Strefa int NOT NULL, PGR_DzlId int, PGR_PrjId int, PGR_Uwagi varchar(255), PGR_OdbNadg int);
CREATE TABLE cdn.PracPlanDni (PPL_PplId serial PRIMARY KEY, PPL_PraId int NOT NULL, PPL_Data timestamp NOT NULL);
CREATE TABLE cdn.PracPlanDniGodz (PGL_PglId serial PRIMARY KEY, PGL_PplId int NOT NULL, PGL_OdGodziny timestamp, PGL_DoGodziny timestamp, PGL_Strefa int NOT NULL);
CREATE TABLE cdn.Dzialy (DZL_DzlId serial PRIMARY KEY, DZL_Kod varchar(50) NOT NULL, DZL_Nieaktywny int NOT NULL DEFAULT 0);
CREATE TABLE cdn.DefProjekty (PRJ_PrjId serial PRIMARY KEY, PRJ_Kod varchar(50) NOT NULL, PRJ_Nieaktywny int NOT NULL DEFAULT 0);
CREATE TABLE cdn.Kraje (Kra_Kod varchar(3) PRIMARY KEY, Kra_Nazwa varchar(50) NOT NULL);
CREATE TABLE cdn.OAtrybutyKlasy (ATK_AtkId serial PRIMARY KEY, ATK_Nazwa varchar(50) NOT NULL);
CREATE TABLE cdn.OAtrybuty (OAT_OatId serial PRIMARY KEY, OAT_AtkId int NOT NULL, OAT_PrcId int NOT NULL);
CREATE TABLE cdn.OAtrybutyHist (ATH_AthId serial PRIMARY KEY, ATH_OatId int NOT NULL, ATH_Wartosc varchar(255) NOT NULL);
CREATE TABLE cdn.PracDiety (PDI_PdiId serial PRIMARY KEY, PDI_PraId int NOT NULL, PDI_Kraj varchar(3) NOT NULL DEFAULT '', PDI_OkresOd timestamp NOT NULL,
  PDI_OkresDo timestamp NOT NULL, PDI_KwotaDiety double precision NOT NULL DEFAULT 0);
CREATE TABLE cdn.TypWyplata (TWP_TwpId serial PRIMARY KEY, TWP_Nazwa varchar(50) NOT NULL);
CREATE TABLE cdn.Dodatki (DOD_DodId serial PRIMARY KEY, DOD_PraId int NOT NULL, DOD_Nazwa varchar(50) NOT NULL, DOD_RdzId int, DOD_Rodzaj int);
CREATE TABLE cdn.DodatkiHist (DOH_DohId serial PRIMARY KEY, DOH_DodId int NOT NULL, DOH_TwpId int NOT NULL, DOH_ListaPlacSymbol int, DOH_Nazwa varchar(50),
  DOH_OkresOd timestamp, DOH_OkresDo timestamp, DOH_WaznyOd timestamp, DOH_WaznyDo timestamp, DOH_Wartosc1 numeric(15,2), DOH_Wartosc2 numeric(15,2),
  DOH_PozyczkaNr varchar(50), DOH_Opis varchar(255), DOH_OpeZalId int, DOH_StaZalId int, DOH_TS_Zal timestamp, DOH_OpeModId int, DOH_StaModId int,
  DOH_TS_Mod timestamp, DOH_OpeModKod varchar(20), DOH_OpeModNazwisko varchar(50), DOH_OpeZalKod varchar(20), DOH_OpeZalNazwisko varchar(50));
CREATE TABLE cdn.DokDefinicje (DDf_DDfID serial PRIMARY KEY, DDf_Klasa int NOT NULL, DDf_Symbol varchar(20) NOT NULL);
-- The absences that CDN.PracModyfikujNieobecnosc writes.
CREATE TABLE cdn.PracNieobec (PNB_PnbId serial PRIMARY KEY, PNB_PraId int NOT NULL, PNB_TnbId int NOT NULL, PNB_OkresOd timestamp NOT NULL,
  PNB_OkresDo timestamp NOT NULL, PNB_Opis varchar(255), PNB_TS_Mod timestamp);
-- The COM stand-in's own table for the working-time summaries (ZestCzasuPracy).
CREATE TABLE cdn.Stub_Zestawienia (ZES_ZesId serial PRIMARY KEY, ZES_PraId int NOT NULL, ZES_OkresOd timestamp, ZES_OkresDo timestamp, ZES_Ilosc int,
  ZES_Czas varchar(10), ZES_CzasNoc varchar(10), ZES_CzasSW varchar(10), ZES_CzasWolne varchar(10), ZES_Nadgodziny50 varchar(10), ZES_Nadgodziny100 varchar(10));

INSERT INTO cdn.DefinicjeStref (DST_Akronim, DST_Nazwa) VALUES
  ('praca.pdst', 'Czas pracy podstawowy'), ('przerwa', 'Przerwa'), ('Polska', 'Praca w Polsce'), ('Niemcy', 'Praca w Niemczech'), ('Francja', 'Praca we Francji');
INSERT INTO cdn.TypNieobec (TNB_Akronim, TNB_Nazwa) VALUES
  ('url.wyp.', 'Urlop wypoczynkowy'), ('url.ojcowski', 'Urlop ojcowski'), ('url.macierz.', 'Urlop macierzyński');
INSERT INTO cdn.Kraje (Kra_Kod, Kra_Nazwa) VALUES ('PL', 'Polska'), ('DE', 'Niemcy'), ('FR', 'Francja');
INSERT INTO cdn.Dzialy (DZL_Kod) VALUES ('Firma');
INSERT INTO cdn.DefProjekty (PRJ_Kod) VALUES ('Brak');

-- T-SQL helpers.
CREATE OR REPLACE FUNCTION public.isnull(anycompatible, anycompatible) RETURNS anycompatible LANGUAGE sql IMMUTABLE AS $$ SELECT COALESCE($1, $2) $$;
CREATE OR REPLACE FUNCTION public.year(timestamp) RETURNS int LANGUAGE sql IMMUTABLE AS $$ SELECT extract(year FROM $1)::int $$;
CREATE OR REPLACE FUNCTION public.month(timestamp) RETURNS int LANGUAGE sql IMMUTABLE AS $$ SELECT extract(month FROM $1)::int $$;
-- format(datetime, '.NET pattern') with yyyy, MM, dd, HH, mm, ss.
CREATE OR REPLACE FUNCTION public.format(timestamp, text) RETURNS text LANGUAGE sql IMMUTABLE AS
  $$ SELECT to_char($1, replace(replace(replace(replace(replace($2, 'yyyy', 'YYYY'), 'dd', 'DD'), 'HH', 'HH24'), 'mm', 'MI'), 'ss', 'SS')) $$;
DROP OPERATOR IF EXISTS public.+ (text, text);
CREATE OPERATOR public.+ (LEFTARG = text, RIGHTARG = text, FUNCTION = textcat);

-- exec CDN.PracModyfikujNieobecnosc: writes the employee's absence of the given type and period.
CREATE FUNCTION cdn.PracModyfikujNieobecnosc(praId int, tsMod timestamp, _brak int, tnbId int, okresOd timestamp, okresDo timestamp, opis text, _rodzaj int,
  _dokOd timestamp, _dokDo timestamp, _uwagi text, _strefa int, _wydzial int) RETURNS void LANGUAGE sql AS
  $$ INSERT INTO cdn.PracNieobec (PNB_PraId, PNB_TnbId, PNB_OkresOd, PNB_OkresDo, PNB_Opis, PNB_TS_Mod) VALUES (praId, tnbId, okresOd, okresDo, opis, tsMod) $$;
