-- The absence days by absence kind (PessoalTempoServicoFaltas) of the service-time periods the nested keys query given selects.
SELECT PessoalTempoServicoFaltas.FK_PessoalTempoServico, PessoalTempoServicoFaltas.FK_Falta, PessoalTempoServicoFaltas.Dias
FROM dbo.PessoalTempoServicoFaltas
WHERE PessoalTempoServicoFaltas.FK_PessoalTempoServico IN (
{0}
)
