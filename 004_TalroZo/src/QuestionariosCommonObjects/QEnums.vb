' Three enumerations for the questionnaire objects: kinds of logged action, kinds of user and
' kinds of answer. Some members carry a System.ComponentModel Description attribute holding
' display text with accents and spaces; members without one have only their identifier. The enums
' are independent of each other.
Imports System.ComponentModel
Namespace Global.InovarDal.QuestionariosCommonObjects
''' <summary>
''' None of these members has an explicit value, so they number from 0 in declaration order, and
''' inserting a member shifts every later value.
''' </summary>
Public Enum QTipoAccaoLog
    Criada
    Alterada
    <Description("Submissão")>
    Submissao
    <Description("Submissão anulada")>
    SubmissaoAnulada
    Encerramento
    <Description("Encerramento anulado")>
    EncerramentoAnulado
    <Description("Eliminar")>
    Eliminar
End Enum

Public Enum QTipoUtilizador
    Consulta = 0
    <Description("Diretor de Turma")>
    DiretorTurma = 1
    <Description("Orientador CEdu")>
    Orientador = 2
    Encaminhador = 3
    <Description("Equipa de gestão")>
    EquipaGestao = 4
    Acompanhante = 5
    <Description("Administrador CEdu")>
    AdministradorCEdu = 6
    <Description("Coordenador DT")>
    CoordenadorDT = 7
    ProfessorTitular = 8
    CoordenadorTurma = 9
    Encaminhado = 10
    EducadorCEEI = 11
End Enum

''' <summary>
''' Numbering starts at 1, so the type's default value 0 matches no member.
''' </summary>
Public Enum QTipoDeResposta
    <Description("Texto")>
    Texto = 1
    <Description("Opção única (Caixa de seleção)")>
    OpcaoUnica = 2
    <Description("Opção única")>
    OpcaoUnicaRadioButton = 3
    <Description("Múltiplas opções")>
    OpcaoMultipla = 4
    <Description("Múltiplos registos (texto)")>
    MultiplaRespostaTextoData = 5
    <Description("Numérico")>
    Numerico = 6
    Data = 7
    Texto_LivreSimples = 8
    Radio_SimNao_Outros = 9
    ListaMultipla_Multipla_Outros = 10
    ListaMultipla_TextoLivre_Unica = 11
    Listagem = 12
    Tabela_UmRegistoPorUtilizador = 13
End Enum

End Namespace
