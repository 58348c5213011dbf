-- The dependants (PessoalDescendentes) of the listed staff
SELECT FK_Pessoal, NomeDescendente, DataNascimento, Deficiente
FROM PessoalDescendentes
WHERE FK_Pessoal IN {0}
ORDER BY FK_Pessoal, DataNascimento
