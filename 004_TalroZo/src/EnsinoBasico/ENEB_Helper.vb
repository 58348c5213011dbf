' Reads fixed-width text records for basic-education exam imports by cutting each field at a fixed
' 1-based position and trimming it. Alunos_txt implements IAlunos for student lines, and
' AluExame_txt implements IAluProva for exam-result lines. Each field has a read-only (start,
' length) tuple that its getter passes to Mid. Interface fields this layout lacks are met by
' private implementations that return constants, so they are reachable only through the interface.
' SetNumProcesso is the one member that rewrites a line, and it does so only when the line's BI
' matches.
Imports MilaLia.Core.Extensions.StringExt

Namespace EnsinoBasico
Public Class ENEB_Helper

#Region "Nested Classes"

    ''' <summary>
    ''' Student line layout: BI 1-9, check 10-13, BI type 14, name 15-74, student type 84, process
    ''' number 91-100. The other interface fields return fixed values.
    ''' </summary>
    Public Class Alunos_txt
        Implements TalroZo.EnsinoBasico.Exame.IAlunos

#Region "BI"
        Public Function GetNumBI(x As String) As String Implements Exame.IAlunos.GetNumBI
            Return Trim(Mid(x, NumBI.Item1, NumBI.Item2))
        End Function

        ''' <summary>
        ''' Item1 is the 1-based start column and Item2 the length, the argument order Mid takes. A
        ''' new tuple is built on each read.
        ''' </summary>
        Public ReadOnly Property NumBI() As Tuple(Of Integer, Integer)
            Get
                Return Tuple.Create(1, 9)
            End Get
        End Property

        ' CheckBI assumes no spaces
        Public Function GetCheckBI(x As String) As String Implements Exame.IAlunos.GetCheckBI
            Return Trim(Mid(x, CheckBI.Item1, CheckBI.Item2))
        End Function

        Public ReadOnly Property CheckBI() As Tuple(Of Integer, Integer)
            Get
                Return Tuple.Create(10, 4)
            End Get
        End Property

        ' BI Number and Check number
        Public Function GetNumAndCheckBI(x As String) As String Implements Exame.IAlunos.GetNumAndCheckBI
            ' Both parts are trimmed before joining, so padding inside the BI field disappears: a
            ' BI field "1234567  " with check "AB1" gives "1234567AB1".
            Return (GetNumBI(x) & GetCheckBI(x)).Trim
        End Function

        ' 0- Tipo de BI (1-Nacional; 9-Escola)
        Public Function GetTipoBI(x As String) As String Implements Exame.IAlunos.GetTipoBI
            Dim y As String = Trim(Mid(x, TipoBI.Item1, TipoBI.Item2))
            ' Any value other than 1 or 9 is reported as type 1. That includes a blank, or a line
            ' too short to reach column 14, where Mid returns an empty string.
            If {"1", "9"}.Contains(y) Then Return y Else Return "1"
        End Function

        Public ReadOnly Property TipoBI() As Tuple(Of Integer, Integer)
            Get
                Return Tuple.Create(14, 1)
            End Get
        End Property
#End Region

#Region "Nome"
        ' 1- Nome
        Public Function GetNome(x As String) As String Implements Exame.IAlunos.GetNome
            Return Trim(Mid(x, Nome.Item1, Nome.Item2))
        End Function

        Public ReadOnly Property Nome() As Tuple(Of Integer, Integer)
            Get
                Return Tuple.Create(15, 60)
            End Get
        End Property
#End Region

        ''' <summary>
        ''' Constant results for fields absent from this layout. Birth date is empty here. Below,
        ''' sex is M, class is empty and student number is 0. Parent and birthplace names are empty,
        ''' social action is a single space and origin school is empty.
        ''' </summary>
        Private Function GetDataNasc(x As String) As String Implements Exame.IAlunos.GetDataNasc
            Return ""
        End Function

#Region "GetSexo"

        Private Function GetSexo(x As String) As String Implements Exame.IAlunos.GetSexo
            Return "M"
        End Function


        Private Function GetTipoAluno(x As String) As String Implements Exame.IAlunos.GetTipoAluno
            ' Upper-casing first lets a lowercase i or c match; unrecognised or blank values
            ' become C.
            Dim y As String = Trim(Mid(x, TipoAluno.Item1, TipoAluno.Item2)).ToUpper
            If {"I", "3", "4", "C"}.Contains(y) Then Return y Else Return "C"
        End Function

        Public Function GetIsAlunoExterno(x As String) As Boolean Implements Exame.IAlunos.GetIsAlunoExterno
            ' Codes 3 and 4 mark an external student. Because GetTipoAluno maps unknown codes to
            ' C, a malformed field counts as not external.
            Return {"3", "4"}.Contains(GetTipoAluno(x))
        End Function

        Public ReadOnly Property TipoAluno() As Tuple(Of Integer, Integer)
            Get
                Return Tuple.Create(84, 1)
            End Get
        End Property

        Private Function GetTurma(x As String) As String Implements Exame.IAlunos.GetTurma
            Return ""
        End Function
#End Region

#Region "GetNumProcesso"

        Public Function GetNumProcesso(x As String) As String Implements Exame.IAlunos.GetNumProcesso
            Return Trim(Mid(x, NumProcesso.Item1, NumProcesso.Item2))
        End Function

        Public ReadOnly Property NumProcesso() As Tuple(Of Integer, Integer)
            Get
                Return Tuple.Create(91, 10)
            End Get
        End Property
#End Region

        ''' <summary>
        ''' Return x with the NumProcesso replaced with the new processo
        ''' </summary>
        ''' <param name="x"></param>
        ''' <returns></returns>
        Public Function SetNumProcesso(x As String, processo As String, bi As String) As String Implements Exame.IAlunos.SetNumProcesso
            ' The trimmed BI from the line must equal bi exactly, and bi itself is not trimmed. If
            ' they differ, the line comes back unchanged.
            If Not GetNumBI(x) = bi Then
                Return x
            Else
                ' Replace
                Dim str1 As String = Mid(x, 1, NumProcesso.Item1 - 1)
                ' With start 91 and length 10, str1 holds characters 1-90 and str2 runs from
                ' character 101 to the end. On a line shorter than 101 characters str2 is empty,
                ' and on one shorter than 90 the new value is appended after the whole line.
                Dim str2 As String = Mid(x, (NumProcesso.Item1 - 1) + NumProcesso.Item2 + 1, x.Length)
                ' PadRight fills the process number to 10 characters so later fields keep their
                ' columns. It does not truncate, so a longer value pushes every later field to the
                ' right.
                Return "{0}{1}{2}".FormatWith(str1, processo.PadRight(NumProcesso.Item2, " "c), str2)
            End If
        End Function

        Private Function GetNumAluno(x As String) As Integer Implements Exame.IAlunos.GetNumAluno
            Return 0
        End Function

        Private Function GetNomePai(x As String) As String Implements Exame.IAlunos.GetNomePai
            Return ""
        End Function

        Private Function GetNomeMae(x As String) As String Implements Exame.IAlunos.GetNomeMae
            Return ""
        End Function

        Private Function GetNaturalDistrito(x As String) As String Implements Exame.IAlunos.GetNaturalDistrito
            Return ""
        End Function

        Private Function GetNaturalConcelho(x As String) As String Implements Exame.IAlunos.GetNaturalConcelho
            Return ""
        End Function

        Private Function GetNaturalFreguesia(x As String) As String Implements Exame.IAlunos.GetNaturalFreguesia
            Return ""
        End Function

        Private Function GetAcaoSocial(x As String) As String Implements Exame.IAlunos.GetAcaoSocial
            Return " "
        End Function

        Private Function GetEscolaOrigem(x As String) As String Implements Exame.IAlunos.GetEscolaOrigem
            Return ""
        End Function

    End Class

    ''' <summary>
    ''' Exam result layout: BI 1-9, exam code 11-13, phase 14, score 15-17. BI type is not read and
    ''' always comes back as 1.
    ''' </summary>
    Public Class AluExame_txt
        Implements TalroZo.EnsinoBasico.Exame.IAluProva

#Region "BI"
        Public Function GetNumBI(x As String) As Integer Implements Exame.IAluProva.GetNumBI
            Dim u = New GLOBAL_.UtilService
            Return u.CInteger(Trim(Mid(x, NumBI.Item1, NumBI.Item2)))
        End Function

        Public ReadOnly Property NumBI() As Tuple(Of Integer, Integer)
            Get
                Return Tuple.Create(1, 9)
            End Get
        End Property

        Private Function GetTipoBI(x As String) As String Implements Exame.IAluProva.GetTipoBI
            Return "1"
        End Function

#End Region

#Region "Exame"
        ' Prova
        Public Function GetProva(x As String) As String Implements Exame.IAluProva.GetProva
            Return Trim(Mid(x, Prova.Item1, Prova.Item2))
        End Function

        Public ReadOnly Property Prova() As Tuple(Of Integer, Integer)
            Get
                Return Tuple.Create(11, 3)
            End Get
        End Property

        ' Fase
        ' 1 ou 2
        ' 3 Digito, Numerico, Opcional
        Public Function GetFase(x As String) As String Implements Exame.IAluProva.GetFase
            Dim y As String = Trim(Mid(x, Fase.Item1, Fase.Item2))
            ' Only 1 or 2 are accepted. Any other phase, including a blank, yields an empty string
            ' rather than a default phase.
            If {"1", "2"}.Contains(y) Then Return y Else Return ""
        End Function

        Public ReadOnly Property Fase() As Tuple(Of Integer, Integer)
            Get
                Return Tuple.Create(14, 1)
            End Get
        End Property

        ' Classificação
        ' 1, 2 ou 3 Digitos, Numerico, Opcional
        ' 0-Zero
        ' 100-Cem
        Public Function GetClassif(x As String) As Integer Implements Exame.IAluProva.GetClassif
            Dim u = New GLOBAL_.UtilService
            Dim classif As Integer = u.CInteger(GetClassifExame(x))
            ' Scores from -1 to 100 pass through unchanged. Anything outside that range, such as
            ' 150 or -5, is returned as 0.
            If classif < -1 OrElse classif > 100 Then Return 0
            Return classif
        End Function

        Public Function TemClassif(x As String) As Boolean Implements Exame.IAluProva.TemClassif
            ' Checks the raw field, so callers can tell a blank score from a written one whatever
            ' GetClassif converts the blank to.
            Return Not String.IsNullOrWhiteSpace(GetClassifExame(x))
        End Function

        Private Function GetClassifExame(x As String) As String
            Return Trim(Mid(x, Classif.Item1, Classif.Item2))
        End Function

        Public ReadOnly Property Classif() As Tuple(Of Integer, Integer)
            Get
                Return Tuple.Create(15, 3)
            End Get
        End Property
#End Region

    End Class

#End Region

End Class
End Namespace
