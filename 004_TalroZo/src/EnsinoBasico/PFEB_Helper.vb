' Reads the fixed-width text lines of the final cycle test import by slicing fields at fixed
' 1-based positions and trimming them. Alunos_txt reads full student records through IAlunos,
' AluDiscip_txt reads per-subject attendance and grade lines through IAluDiscip, and AluProva_txt
' reads test results through IAluProva. Each field pairs a getter with a read-only (start, length)
' tuple passed to Mid, so changing a layout means editing only that tuple. Coded fields are
' checked against small sets of values and fall back to a default. SetNumProcesso rewrites the
' process number columns only for the line whose BI matches.
Imports MilaLia.Core.Extensions.StringExt

Namespace EnsinoBasico
Public Class PFEB_Helper

#Region "Nested Classes"

    ''' <summary>
    ''' Student line layout: BI 1-9, check 10-13, BI type 14, name 15-74, birth date 75-82, sex 83,
    ''' student type 84, class 85-90, process 91-100, student number 101-109, father 110-169, mother
    ''' 170-229, district 230-231, municipality 232-233, parish 234-273, social action 274, origin
    ''' school 275-280.
    ''' </summary>
    Public Class Alunos_txt
        Implements TalroZo.EnsinoBasico.Exame.IAlunos

#Region "BI"
        Public Function GetNumBI(x As String) As String Implements Exame.IAlunos.GetNumBI
            Return Trim(Mid(x, NumBI.Item1, NumBI.Item2))
        End Function

        Public ReadOnly Property NumBI() As Tuple(Of Integer, Integer)
            Get
                ' Item1 is the 1-based start column and Item2 the length, the argument order Mid
                ' takes. A new tuple is built on each read.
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
            ' Joins the trimmed BI and check fields, so a BI field "1234567  " with check "AB1"
            ' yields "1234567AB1".
            Return (GetNumBI(x) & GetCheckBI(x)).Trim
        End Function

        ' GAP-BIAMBOS
        Public Function GetTipoBI(x As String) As String Implements Exame.IAlunos.GetTipoBI
            Dim y As String = Trim(Mid(x, TipoBI.Item1, TipoBI.Item2))
            ' Blank or unknown values fall back to type 1, as does a line too short to reach
            ' column 14, where Mid returns an empty string.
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
            ' Unlike the other text fields in this class, the name is upper-cased as it is read.
            Return Trim(Mid(x, Nome.Item1, Nome.Item2)).ToUpper
        End Function

        Public ReadOnly Property Nome() As Tuple(Of Integer, Integer)
            Get
                Return Tuple.Create(15, 60)
            End Get
        End Property
#End Region

#Region "GetDataNasc"

        Public Function GetDataNasc(x As String) As String Implements Exame.IAlunos.GetDataNasc
            ' Returned as the raw 8 characters, trimmed; no date parsing or validation is done
            ' here.
            Return Trim(Mid(x, DataNasc.Item1, DataNasc.Item2))
        End Function

        Public ReadOnly Property DataNasc() As Tuple(Of Integer, Integer)
            Get
                Return Tuple.Create(75, 8)
            End Get
        End Property
#End Region

#Region "Sexo"

        '8- Sexo (M-Masculino F-Feminino)1 Digito, Alfabético, Obrigatório
        Public Function GetSexo(x As String) As String Implements Exame.IAlunos.GetSexo
            Dim y As String = Trim(Mid(x, Sexo.Item1, Sexo.Item2)).ToUpper
            ' A lowercase m or f is accepted after ToUpper; anything else, including a blank,
            ' becomes M.
            If {"M", "F"}.Contains(y) Then Return y Else Return "M"
        End Function

        Public ReadOnly Property Sexo() As Tuple(Of Integer, Integer)
            Get
                Return Tuple.Create(83, 1)
            End Get
        End Property
#End Region

#Region "Tipo Aluno"

        Public Function GetTipoAluno(x As String) As String Implements Exame.IAlunos.GetTipoAluno
            Dim y As String = Trim(Mid(x, TipoAluno.Item1, TipoAluno.Item2)).ToUpper
            ' Only I, 3 and C are kept; every other value, including 4, becomes C.
            If {"I", "3", "C"}.Contains(y) Then Return y Else Return "C"
        End Function

        Public ReadOnly Property TipoAluno() As Tuple(Of Integer, Integer)
            Get
                Return Tuple.Create(84, 1)
            End Get
        End Property

        Public Function GetIsAlunoExterno(x As String) As Boolean Implements Exame.IAlunos.GetIsAlunoExterno
            ' GetTipoAluno keeps only I, 3 and C, so the result is true exactly when column 84
            ' holds 3.
            Return {"3", "4"}.Contains(GetTipoAluno(x))
        End Function
#End Region

#Region "Turma"
        Public Function GetTurma(x As String) As String Implements Exame.IAlunos.GetTurma
            ' Six characters at 85-90, ending just before the process number field.
            Return Trim(Mid(x, Turma.Item1, Turma.Item2))
        End Function

        Public ReadOnly Property Turma() As Tuple(Of Integer, Integer)
            Get
                Return Tuple.Create(85, 6)
            End Get
        End Property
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

        ' Use:
        '   3. Outros Elementos (Opcional)
        '       A escola de origem utiliza esse campo para indicar a turma atribuida ao aluno
        '       para realização das Provas Fina de Ciclo, a fim de identificar localmente o aluno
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
                ' character 101 to the end, so the student number and every later field are kept.
                ' On a line shorter than 101 characters str2 is empty.
                Dim str2 As String = Mid(x, (NumProcesso.Item1 - 1) + NumProcesso.Item2 + 1, x.Length)
                ' PadRight fills the process number to 10 characters so that the student number
                ' still starts at column 101. It does not truncate, so a longer value shifts every
                ' later field to the right.
                Return "{0}{1}{2}".FormatWith(str1, processo.PadRight(NumProcesso.Item2, " "c), str2)
            End If
        End Function

#Region "GetNumAluno"

        '9- Número interno do Aluno atribuido pela Escola (A-Z 0-2147483647) 9 Dígitos, Alfabético, Obrigatório
        Public Function GetNumAluno(x As String) As Integer Implements Exame.IAlunos.GetNumAluno
            Dim u = New GLOBAL_.UtilService
            ' The nine characters at 101-109 are trimmed and converted by UtilService.CInteger.
            ' How non-numeric text converts depends on that method.
            Return u.CInteger(Trim(Mid(x, NumAluno.Item1, NumAluno.Item2)))
        End Function

        Public ReadOnly Property NumAluno() As Tuple(Of Integer, Integer)
            Get
                Return Tuple.Create(101, 9)
            End Get
        End Property

#End Region


#Region "GetNomePai"

        Public Function GetNomePai(x As String) As String Implements Exame.IAlunos.GetNomePai
            Return Trim(Mid(x, NomePai.Item1, NomePai.Item2))
        End Function

        Public ReadOnly Property NomePai() As Tuple(Of Integer, Integer)
            Get
                Return Tuple.Create(110, 60)
            End Get
        End Property
#End Region

#Region "GetNomeMae"

        Public Function GetNomeMae(x As String) As String Implements Exame.IAlunos.GetNomeMae
            Return Trim(Mid(x, NomeMae.Item1, NomeMae.Item2))
        End Function

        Public ReadOnly Property NomeMae() As Tuple(Of Integer, Integer)
            Get
                Return Tuple.Create(170, 60)
            End Get
        End Property
#End Region

#Region "GetNaturalDistrito"

        Public Function GetNaturalDistrito(x As String) As String Implements Exame.IAlunos.GetNaturalDistrito
            Return Trim(Mid(x, NaturalDistrito.Item1, NaturalDistrito.Item2))
        End Function

        Public ReadOnly Property NaturalDistrito() As Tuple(Of Integer, Integer)
            Get
                Return Tuple.Create(230, 2)
            End Get
        End Property
#End Region

#Region "GetNaturalConcelho"

        Public Function GetNaturalConcelho(x As String) As String Implements Exame.IAlunos.GetNaturalConcelho
            Return Trim(Mid(x, NaturalConcelho.Item1, NaturalConcelho.Item2))
        End Function

        Public ReadOnly Property NaturalConcelho() As Tuple(Of Integer, Integer)
            Get
                Return Tuple.Create(232, 2)
            End Get
        End Property

#End Region

#Region "GetNaturalFreguesia"

        Public Function GetNaturalFreguesia(x As String) As String Implements Exame.IAlunos.GetNaturalFreguesia
            Return Trim(Mid(x, NaturalFreguesia.Item1, NaturalFreguesia.Item2))
        End Function

        Public ReadOnly Property NaturalFreguesia() As Tuple(Of Integer, Integer)
            Get
                Return Tuple.Create(234, 40)
            End Get
        End Property
#End Region

#Region "GetAcaoSocial"

        Public Function GetAcaoSocial(x As String) As String Implements Exame.IAlunos.GetAcaoSocial
            Dim y As String = Trim(Mid(x, AcaoSocial.Item1, AcaoSocial.Item2)).ToUpper
            ' The field is trimmed before the test, so a blank reads as an empty string. That
            ' misses the list and returns the single space default. An A or B in either case comes
            ' back upper-cased.
            If {"A", "B", " "}.Contains(y) Then Return y Else Return " "
        End Function

        Public ReadOnly Property AcaoSocial() As Tuple(Of Integer, Integer)
            Get
                Return Tuple.Create(274, 1)
            End Get
        End Property
#End Region


        Public Function GetEscolaOrigem(x As String) As String Implements Exame.IAlunos.GetEscolaOrigem
            ' Six characters at 275-280, the last field of the student layout.
            Return Trim(Mid(x, EscolaOrigem.Item1, EscolaOrigem.Item2))
        End Function

        Public ReadOnly Property EscolaOrigem() As Tuple(Of Integer, Integer)
            Get
                Return Tuple.Create(275, 6)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Per-subject line layout, packed with no gaps: BI 1-9, BI type 10, subject code 11-14, two
    ''' 3-character absence counts at 15-17 and 18-20, attendance level 21-22, test points 23-25,
    ''' test level 26, final level 27-28.
    ''' </summary>
    Public Class AluDiscip_txt
        Implements TalroZo.EnsinoBasico.Exame.IAluDiscip

#Region "BI"
        Public Function GetNumBI(x As String) As Integer Implements Exame.IAluDiscip.GetNumBI
            Dim u = New GLOBAL_.UtilService
            Return u.CInteger(Trim(Mid(x, NumBI.Item1, NumBI.Item2)))
        End Function

        Public ReadOnly Property NumBI() As Tuple(Of Integer, Integer)
            Get
                Return Tuple.Create(1, 9)
            End Get
        End Property

        Public Function GetTipoBI(x As String) As String Implements Exame.IAluDiscip.GetTipoBI
            Dim y As String = Trim(Mid(x, TipoBI.Item1, TipoBI.Item2))
            ' Here the BI type sits at column 10, right after the BI, unlike the student layout
            ' where it is column 14. Unknown values default to 1.
            If {"1", "9"}.Contains(y) Then Return y Else Return "1"
        End Function

        Public ReadOnly Property TipoBI() As Tuple(Of Integer, Integer)
            Get
                Return Tuple.Create(10, 1)
            End Get
        End Property
#End Region

#Region "Discipl"

        Public Function GetDiscip(x As String) As String Implements Exame.IAluDiscip.GetDiscip
            ' Four characters at 11-14, which ends just before the first absence count.
            Return Trim(Mid(x, Discip.Item1, Discip.Item2))
        End Function

        Public ReadOnly Property Discip() As Tuple(Of Integer, Integer)
            Get
                Return Tuple.Create(11, 4)
            End Get
        End Property
#End Region

#Region "Faltas"

        Public Function GetFaltasT(x As String) As String Implements Exame.IAluDiscip.GetFaltasT
            ' Returned as trimmed text; the count is not converted to a number here.
            Return Trim(Mid(x, FaltasT.Item1, FaltasT.Item2))
        End Function

        ''' <summary>
        ''' M
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property FaltasT() As Tuple(Of Integer, Integer)
            Get
                Return Tuple.Create(15, 3)
            End Get
        End Property

        Public Function GetFaltasI(x As String) As String Implements Exame.IAluDiscip.GetFaltasI
            Return Trim(Mid(x, FaltasI.Item1, FaltasI.Item2))
        End Function

        ''' <summary>
        ''' M fixo
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property FaltasI() As Tuple(Of Integer, Integer)
            Get
                Return Tuple.Create(18, 3)
            End Get
        End Property
#End Region

#Region "FreqNivel"

        Public Function GetFreqNivel(x As String) As String Implements Exame.IAluDiscip.GetFreqNivel
            ' Two columns are read for the attendance level, and Trim removes padding around a
            ' single-digit value.
            Return Trim(Mid(x, FreqNivel.Item1, FreqNivel.Item2))
        End Function

        ''' <summary>
        ''' 1/2/3/4/5
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property FreqNivel() As Tuple(Of Integer, Integer)
            Get
                Return Tuple.Create(21, 2)
            End Get
        End Property
#End Region

#Region "AvalProv"

        Public Function GetProvaPontos(x As String) As String Implements Exame.IAluDiscip.GetProvaPontos
            ' Three columns at 23-25 are returned as text, with no range check on the points.
            Return Trim(Mid(x, ProvaPontos.Item1, ProvaPontos.Item2))
        End Function

        ''' <summary>
        ''' M fixo
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ProvaPontos() As Tuple(Of Integer, Integer)
            Get
                Return Tuple.Create(23, 3)
            End Get
        End Property

        Public Function GetProvaNivel(x As String) As String Implements Exame.IAluDiscip.GetProvaNivel
            Return Trim(Mid(x, ProvaNivel.Item1, ProvaNivel.Item2))
        End Function

        ''' <summary>
        ''' 1/2/3/4/5
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property ProvaNivel() As Tuple(Of Integer, Integer)
            Get
                Return Tuple.Create(26, 1)
            End Get
        End Property
#End Region

#Region "AvalFinal"

        Public Function GetCFNivel(x As String) As String Implements Exame.IAluDiscip.GetCFNivel
            ' Levels are passed through as text, without checking the 1-5 range noted on the
            ' tuple.
            Return Trim(Mid(x, CFNivel.Item1, CFNivel.Item2))
        End Function

        ''' <summary>
        ''' 1/2/3/4/5
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property CFNivel() As Tuple(Of Integer, Integer)
            Get
                Return Tuple.Create(27, 2)
            End Get
        End Property
#End Region

    End Class

    ''' <summary>
    ''' Test result layout: BI 1-9, BI type 10, test code 11-13, phase 14, score 15-17.
    ''' </summary>
    Public Class AluProva_txt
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

        Public Function GetTipoBI(x As String) As String Implements Exame.IAluProva.GetTipoBI
            Dim y As String = Trim(Mid(x, TipoBI.Item1, TipoBI.Item2))
            If {"1", "9"}.Contains(y) Then Return y Else Return "1"
        End Function

        Public ReadOnly Property TipoBI() As Tuple(Of Integer, Integer)
            Get
                Return Tuple.Create(10, 1)
            End Get
        End Property
#End Region

#Region "Prova"
        'Codigo:Prova
        ' GAP: Usar o código de Exame sem o sufixo - Fase (520 vice 520/1)
        ' GAP
        '           011-LP2
        '           015-MAT2
        '           019-CN2
        '           022-HG2
        ' 3 Digits
        Public Function GetProva(x As String) As String Implements Exame.IAluProva.GetProva
            ' Reads only three columns, so the phase is never part of the code; it is read
            ' separately from column 14.
            Return Trim(Mid(x, Prova.Item1, Prova.Item2))
        End Function

        Public ReadOnly Property Prova() As Tuple(Of Integer, Integer)
            Get
                Return Tuple.Create(11, 3)
            End Get
        End Property
#End Region

#Region "Fase"
        ' 1 ou 2
        ' 1 Digito, Numerico
        Public Function GetFase(x As String) As String Implements Exame.IAluProva.GetFase
            Dim y As String = Trim(Mid(x, Fase.Item1, Fase.Item2))
            ' An invalid or blank phase defaults to 1 here, whereas the exam reader in ENEB_Helper
            ' returns an empty string.
            If {"1", "2"}.Contains(y) Then Return y Else Return "1"
        End Function

        Public ReadOnly Property Fase() As Tuple(Of Integer, Integer)
            Get
                Return Tuple.Create(14, 1)
            End Get
        End Property
#End Region

#Region "Classification"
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
