UPDATE ParEmp SET Valor = '1' WHERE CPar = 'NIntMensal'
