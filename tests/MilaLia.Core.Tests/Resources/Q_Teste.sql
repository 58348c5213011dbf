select 1 -- Q_Teste
