-- The local database and the account that App.config's ConnectionString uses.
CREATE DATABASE IF NOT EXISTS WellelinDB;
CREATE USER IF NOT EXISTS 'wellelin'@'localhost' IDENTIFIED BY 'wellelin';
CREATE USER IF NOT EXISTS 'wellelin'@'127.0.0.1' IDENTIFIED BY 'wellelin';
GRANT ALL PRIVILEGES ON WellelinDB.* TO 'wellelin'@'localhost';
GRANT ALL PRIVILEGES ON WellelinDB.* TO 'wellelin'@'127.0.0.1';
FLUSH PRIVILEGES;
