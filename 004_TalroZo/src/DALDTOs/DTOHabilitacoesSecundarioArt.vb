' Holds one secondary-level record with its key and links (PK_HabilitacaoSecundarioArt, FK_Aluno,
' FK_Nivel, FK_Curriculo), per-year school-year strings and pass flags for years 10 to 12,
' averages with and without EF, registry fields (PAT, Livro, Folha, Projecto) and a list of
' DTOHabilitacoesSecundarioNotasArt entries. An instance is made either blank through GetEmpty or
' fully filled through the public constructor, which copies each argument into its property.
' Nothing is validated or computed here; every value arrives ready-made from the caller.
Namespace DALDTOs

    Public Class DTOHabilitacoesSecundarioArt

        Public Property Projecto As String
        Public Property DataPAT As Date
        Public Property PAT As String
        Public Property Livro As String
        Public Property Folha As String
        Public Property TemEA As Boolean
        Public Property NotaMediaAcessoComEF As Double
        Public Property Transita10Ano As Boolean
        Public Property Transita11Ano As Boolean
        Public Property Transita12Ano As Boolean

        Public Overloads Property PK_HabilitacaoSecundarioArt As Integer
        Public Overloads Property FK_Aluno As Integer
        Public Overloads Property FK_Nivel As Integer
        Public Overloads Property FK_Curriculo As Integer
        Public Overloads Property Nome_Curriculo As String
        Public Overloads Property AnoLectivo10_Ano As String
        Public Overloads Property AnoLectivo10Ano_Texto As String
        Public Overloads Property AnoLectivo11_Ano As String
        Public Overloads Property AnoLectivo11Ano_Texto As String
        Public Overloads Property AnoLectivo12_Ano As String
        Public Overloads Property AnoLectivo12Ano_Texto As String
        Public Overloads Property Nota_MediaComEF As Double
        ''' <summary>
        ''' The diploma date is kept as free text, unlike DataPAT, which is a Date.
        ''' </summary>
        Public Overloads Property Data_Diploma As String
        Public Overloads Property Lista_Notas As List(Of DTOHabilitacoesSecundarioNotasArt)
        Public Property NotaMediaAcessoSemEF As Double
        Public Property NotaMediaSemEF As Double
        Public Property CEI As Boolean

        ''' <summary>
        ''' Because the parameterless constructor is private, this is the only way to get a blank
        ''' instance from outside. Lista_Notas starts as an empty list, so callers can add to it at
        ''' once, while the other properties keep their type defaults.
        ''' </summary>
        Public Shared Function GetEmpty() As DTOHabilitacoesSecundarioArt
            Return New DTOHabilitacoesSecundarioArt()
        End Function

        Private Sub New()
            Lista_Notas = New List(Of DTOHabilitacoesSecundarioNotasArt)
        End Sub

        ''' <summary>
        ''' The parameters come in a different order from the property declarations. mediaSemEF
        ''' comes before mediaAcessoSemEF, and both are Double, so swapping them positionally still
        ''' compiles.
        ''' </summary>
        Public Sub New(PKHabilitacaoSecundario As Integer, FKAluno As Integer, FKNivel As Integer,
                       FKCurriculo As Integer, NomeCurriculo As String, AnoLectivo10Ano As String,
                       AnoLectivo10AnoTexto As String, AnoLectivo11Ano As String, AnoLectivo11AnoTexto As String,
                       AnoLectivo12Ano As String, AnoLectivo12AnoTexto As String, NotaMediaComEF As Double,
                       DataDiploma As String, ListaNotas As List(Of DTOHabilitacoesSecundarioNotasArt),
                       Transita10 As Boolean, Transita11 As Boolean, Transita12 As Boolean,
                       NotaMediaDeAcessoEnsinoSuperiorComEF As Double, TemEnsinoArticulado As Boolean,
                       PATTec As String, tLivro As String, tFolha As String, txtProjecto As String,
                       dPAT As Date, mediaSemEF As Double, mediaAcessoSemEF As Double, CEI As Boolean)

            Projecto = txtProjecto
            DataPAT = dPAT
            PAT = PATTec
            Livro = tLivro
            Folha = tFolha

            PK_HabilitacaoSecundarioArt = PKHabilitacaoSecundario
            FK_Aluno = FKAluno
            FK_Nivel = FKNivel
            FK_Curriculo = FKCurriculo
            Nome_Curriculo = NomeCurriculo
            AnoLectivo10_Ano = AnoLectivo10Ano
            AnoLectivo10Ano_Texto = AnoLectivo10AnoTexto
            AnoLectivo11_Ano = AnoLectivo11Ano
            AnoLectivo11Ano_Texto = AnoLectivo11AnoTexto
            AnoLectivo12_Ano = AnoLectivo12Ano
            AnoLectivo12Ano_Texto = AnoLectivo12AnoTexto
            Nota_MediaComEF = NotaMediaComEF
            Data_Diploma = DataDiploma
            ' The caller's list instance itself is stored, so later changes to that list show up
            ' here. A Nothing argument leaves Lista_Notas Nothing, unlike GetEmpty.
            Lista_Notas = ListaNotas
            Transita10Ano = Transita10
            Transita11Ano = Transita11
            Transita12Ano = Transita12
            NotaMediaAcessoComEF = NotaMediaDeAcessoEnsinoSuperiorComEF
            TemEA = TemEnsinoArticulado
            NotaMediaSemEF = mediaSemEF
            NotaMediaAcessoSemEF = mediaAcessoSemEF
            ' Me. is required because the parameter CEI hides the property of the same name.
            ' Without it, the parameter would be assigned to itself and the property would stay
            ' False.
            Me.CEI = CEI
        End Sub


    End Class

End Namespace
