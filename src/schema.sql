-- Epostrelay's databases: Emailrelay holds the mail queue and the archive of sent mail, MB the
-- customers, products and discount templates that the price files are made from.
CREATE DATABASE IF NOT EXISTS Emailrelay;
USE Emailrelay;
CREATE TABLE epostarkiv (Mytimestamp VARCHAR(20), fromsystem VARCHAR(100), Regdatum VARCHAR(30),
  epostfrom VARCHAR(100), eposttill VARCHAR(100), epostsubject VARCHAR(255), epostbody TEXT);
CREATE TABLE inkommandeepost LIKE epostarkiv;
ALTER TABLE inkommandeepost ADD Klart VARCHAR(10);
CREATE TABLE inkommandeeposttillf LIKE epostarkiv;
CREATE TABLE inkommandeepostbu2 LIKE epostarkiv;

CREATE DATABASE IF NOT EXISTS MB;
USE MB;
CREATE TABLE kundreg (ClientID VARCHAR(10), Kundnummer VARCHAR(20), Kundnamn VARCHAR(100),
  Grundnominering INT);
CREATE TABLE Produktreg (ClientID VARCHAR(10), Prodnummer VARCHAR(20), Prodnamn VARCHAR(100),
  prisfaktor DOUBLE, antal DOUBLE, enhet VARCHAR(20), antiforpack VARCHAR(20), ejrabatt DOUBLE,
  nyhet DOUBLE, erbjudande DOUBLE, produktgrupp VARCHAR(20), utpris1 DOUBLE, utpris2 DOUBLE,
  utpris3 DOUBLE, utpris4 DOUBLE, utpris5 DOUBLE, utpris6 DOUBLE, utpris7 DOUBLE);
CREATE TABLE rabattmall (ClientID VARCHAR(10), rabattmallnr VARCHAR(20), produktgrupp VARCHAR(20),
  produktnummer VARCHAR(20), prislista INT, rabatt DOUBLE, fastpris DOUBLE, fron DATE, tom DATE);
