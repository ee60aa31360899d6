-- Stand-in for the CRITERIA tables (not to be had here): the tables and columns that ServiziDAO
-- and AnagraficheDAO read, on PostgreSQL. Text is varchar, as fixed-width char would pad values.
CREATE TABLE jcoiana (anakey varchar(20), ananom varchar(60), anacit varchar(40), anaprv varchar(4));
CREATE TABLE javesta (stakco varchar(10), staktr varchar(2), stades varchar(60));
CREATE TABLE javerdv (siskco varchar(10), siskcl varchar(2), sisktr varchar(4), sisdes varchar(60));
CREATE TABLE javecso (csokey varchar(10), csodes varchar(60));
CREATE TABLE javecde (cdekey varchar(10), cdedes varchar(60));
CREATE TABLE jtoppet (topetkco varchar(20), topetkli varchar(2), topetdes varchar(60));
CREATE TABLE jtopset (tosetkey varchar(20), tosetdes varchar(60));
CREATE TABLE jtopser (toserkco varchar(20), toserktp varchar(10), toserfti varchar(2), toserdes varchar(60));
CREATE TABLE jtopdis (todiskco varchar(30), todiskdt date,
    todisset_1 integer, todisset_2 integer, todisset_3 integer, todisset_4 integer, todisset_5 integer, todisset_6 integer,
    todisfts varchar(1), todisfdp varchar(1), todisfdn varchar(1));
CREATE TABLE jtopcat (tocotkco varchar(30), tocotkfl varchar(1), tocotkcl varchar(20), tocotdli date, tocotcva varchar(4), tocotfat numeric(12,4));
CREATE TABLE jtopcar (tocorkco varchar(30), tocorkfl varchar(1), tocorkcl varchar(20), tocorkdt date,
    tocorset_1 integer, tocorset_2 integer, tocorset_3 integer, tocorset_4 integer, tocorset_5 integer, tocorset_6 integer,
    tocorfcp varchar(1), tocorfcn varchar(1), tocorfcg varchar(1));
CREATE TABLE jtoppat (topvtkco varchar(30), topvtkfl varchar(1), topvtkcl varchar(20), topvtdli date, topvtcva varchar(4), topvtfat numeric(12,4));
CREATE TABLE jtoppar (topvrkco varchar(30), topvrkfl varchar(1), topvrkcl varchar(20), topvrkdt date,
    topvrset_1 integer, topvrset_2 integer, topvrset_3 integer, topvrset_4 integer, topvrset_5 integer, topvrset_6 integer,
    topvrfcp varchar(1), topvrfcn varchar(1), topvrfcg varchar(1));
