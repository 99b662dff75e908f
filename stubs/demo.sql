-- Demo data for the start and test commands: a MariaDB user with a password and two demo
-- company databases on the schema in src/schema.sql. Run from the repository's root.
SET NAMES utf8mb4;
CREATE USER IF NOT EXISTS 'calvitor'@'%' IDENTIFIED BY 'calvitor2026';
CREATE USER IF NOT EXISTS 'calvitor'@'localhost' IDENTIFIED BY 'calvitor2026';

CREATE DATABASE IF NOT EXISTS calvitor_demo CHARACTER SET utf8mb4;
GRANT ALL ON calvitor_demo.* TO 'calvitor'@'%';
GRANT ALL ON calvitor_demo.* TO 'calvitor'@'localhost';
USE calvitor_demo;
SOURCE src/schema.sql;
INSERT IGNORE INTO ParEmp (CPar, Valor) VALUES ('NomeEmpresa', 'Empresa Demo, Lda'), ('AnoProc', '2026'), ('NIntMensal', '0');
INSERT IGNORE INTO DrLan (Dr, Descr, TLan) VALUES (1, 'Diário de Bancos', 'N'), (2, 'Diário de Caixa', 'N'), (3, 'Diário de Operações Diversas', 'N');
INSERT IGNORE INTO TpDoc (TDoc, Descr) VALUES (1, 'Extrato Bancário'), (2, 'Aviso de Débito'), (3, 'Aviso de Crédito');
INSERT IGNORE INTO Conta (Cntb, CConta, Descr) VALUES
  ('G', '12101', 'Banco Demo - Depósitos à Ordem'),
  ('G', '2211', 'Fornecedores c/c'),
  ('G', '2111', 'Clientes c/c'),
  ('G', '6221', 'Comunicações'),
  ('G', '6981', 'Juros Suportados');

CREATE DATABASE IF NOT EXISTS calvitor_demo2 CHARACTER SET utf8mb4;
GRANT ALL ON calvitor_demo2.* TO 'calvitor'@'%';
GRANT ALL ON calvitor_demo2.* TO 'calvitor'@'localhost';
USE calvitor_demo2;
SOURCE src/schema.sql;
INSERT IGNORE INTO ParEmp (CPar, Valor) VALUES ('NomeEmpresa', 'Segunda Empresa Demo, SA'), ('AnoProc', '2026'), ('NIntMensal', '1');
INSERT IGNORE INTO DrLan (Dr, Descr, TLan) VALUES (1, 'Diário de Bancos', 'N');
INSERT IGNORE INTO TpDoc (TDoc, Descr) VALUES (1, 'Extrato Bancário');
INSERT IGNORE INTO Conta (Cntb, CConta, Descr) VALUES ('G', '12101', 'Banco Demo - Depósitos à Ordem'), ('G', '2211', 'Fornecedores c/c');
