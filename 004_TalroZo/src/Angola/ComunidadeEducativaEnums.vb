' Defines two enums whose Description texts serve as labels: averbamento outcomes, and the moment
' at which one is recorded.
Imports System.ComponentModel

Namespace Angola
    ''' <summary>
    ''' Vazio is 0 and has an empty Description, so it is the default. The lettered notes a to d
    ''' take 3 to 6, and e and f take 8 and 9, with EA at 7 between d and e.
    ''' </summary>
    Public Enum AverbAngola

        <Description("")> Vazio = 0
        <Description("Transita")> Transita = 1
        <Description("Não Transita")> NaoTransita = 2
        <Description("a) - Aluno(a) com currículo Alternativo (Decreto-Presidencial 20_2011)")> a = 3
        <Description("b) - A falta de assiduidade, por doença prolongada, inviabilizou a avaliação sumativa")> b = 4
        <Description("c) - A data de admissão do(a) aluno(a) não permitiu a avaliação sumativa")> c = 5
        <Description("d) - Transferido")> d = 6
        <Description("Admitido a Exame")> EA = 7
        <Description("e) - Aluno(a) ao abrigo do Decreto Presidencial 20/11")> e = 8
        <Description("f) - Classificação suspensa ao abrigo da norma indicada pela tutela")> f = 9
        <Description("Admitido ao Exame de Recurso")> EAR = 10

        <Description("Apto")> Apto = 11
        <Description("Não Apto")> NaoApto = 12
    End Enum

    ''' <summary>
    ''' Values 1 to 4, so 0 is not a valid moment.
    ''' </summary>
    Public Enum MomentoAverbamento
        <Description("PRIMEIRO")> primeiro = 1
        <Description("SEGUNDO")> segundo = 2
        <Description("TERCEIRO")> terceiro = 3
        <Description("FINAL")> final = 4
    End Enum

End Namespace
