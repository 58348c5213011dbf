-- The career steps (PessoalEscaloes) of the listed staff, with the step's index (Escaloes)
SELECT PessoalEscaloes.IDFuncionario, PessoalEscaloes.IDEscalao, PessoalEscaloes.DataAlteracao, Escaloes.Indice
FROM PessoalEscaloes
LEFT OUTER JOIN Escaloes ON PessoalEscaloes.IDEscalao = Escaloes.PK_Escaloes
WHERE PessoalEscaloes.IDFuncionario IN {0}
ORDER BY PessoalEscaloes.IDFuncionario, PessoalEscaloes.DataAlteracao
