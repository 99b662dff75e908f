DELETE FROM LnMov;
DELETE FROM RsMov;
DELETE FROM Conta;
DELETE FROM DrLan;
DELETE FROM TpDoc;
DELETE FROM ParEmp;
INSERT INTO ParEmp (CPar, Valor) VALUES ('NomeEmpresa', 'Empresa Teste'), ('AnoProc', '2026'), ('NIntMensal', '0');
INSERT INTO DrLan (Dr, Descr, TLan) VALUES (1, 'Diário de Bancos', 'N');
INSERT INTO TpDoc (TDoc, Descr) VALUES (1, 'Extrato Bancário');
INSERT INTO Conta (Cntb, CConta, Descr) VALUES ('G', '12101', 'Banco'), ('G', '2211', 'Fornecedores'), ('G', '2111', 'Clientes'), ('G', '6981', 'Juros')
