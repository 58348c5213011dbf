' Extends the Pessoal active record with typed accessors over nullable columns. Each accessor
' reads through GetColumnValue and writes through SetColumnValue on the record itself, so the
' record's column storage is the only state they share. Most nullable columns come as a pair. The
' value property is written as an XML attribute and turns a null column into a default (0, False,
' 0.0 or 1 January 1900). Its XmlIgnore HasValue partner reports whether the column is null and
' can clear or seed it. A caller that must tell null apart from the default has to read HasValue,
' because the value property alone cannot show the difference.
Imports SubSonic
Imports System.Xml.Serialization

Namespace DALGESTREC
    Partial Public Class Pessoal
        Inherits ActiveRecord(Of Pessoal)

#Region " Properties"

        ''' <summary>
        ''' Excluded from XML serialization; it only reports and toggles the nullness of the
        ''' TipoCarreira column, which it reads as a nullable Int32.
        ''' </summary>
        <XmlIgnore()> _
        Public Property TipoCarreiraHasValue() As Boolean
            Get
                ' True exactly when the stored value is not null. A stored 0 therefore yields
                ' True, and only a null column yields False.
                Return If(Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.TipoCarreira) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                ' False always writes null. True writes 0 only when the column is null and
                ' otherwise keeps the stored number. Example: a column holding 7, set True, stays
                ' 7; a null column, set True, becomes 0; then set False, it is null again. Is
                ' binds tighter than And, so the inner test reads value And (o Is Nothing).
                Dim o = Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.TipoCarreira) : If Not value Then SetColumnValue(Columns.TipoCarreira, Nothing) Else If value And o Is Nothing Then SetColumnValue(Columns.TipoCarreira, 0)
            End Set
        End Property

        ''' <summary>
        ''' Serialized as the AbonadoNestaEscola attribute. The column is read as a nullable Boolean
        ''' so that a null can be caught before it is converted to a plain Boolean.
        ''' </summary>
        <XmlAttribute("AbonadoNestaEscola")> _
        Public Property AbonadoNestaEscola() As Boolean
            Get
                If Me.GetColumnValue(Of Nullable(Of System.Boolean))(Columns.AbonadoNestaEscola) Is Nothing Then
                    ' Returning Nothing from a Boolean property yields False, so a null column and
                    ' a stored False read alike. AbonadoNestaEscolaHasValue tells the two apart.
                    Return Nothing
                Else
                    ' The column is read a second time here, and the non-null nullable is
                    ' converted to a plain Boolean on return.
                    Return Me.GetColumnValue(Of Nullable(Of System.Boolean))(Columns.AbonadoNestaEscola)
                End If
            End Get
            Set(ByVal value As Boolean)
                ' Always stores a non-null Boolean, so any assignment, even of False, leaves
                ' AbonadoNestaEscolaHasValue True.
                SetColumnValue(Columns.AbonadoNestaEscola, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property AbonadoNestaEscolaHasValue() As Boolean
            Get
                ' True for any stored Boolean, including False; False only when the column is
                ' null.
                Return If(Me.GetColumnValue(Of Nullable(Of System.Boolean))(Columns.AbonadoNestaEscola) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                ' Seeding a null column stores False, not True. After HasValue = True on a null
                ' column, AbonadoNestaEscola still reads False, but the column is no longer null.
                ' Setting False writes null regardless of the current value.
                Dim o = Me.GetColumnValue(Of Nullable(Of System.Boolean))(Columns.AbonadoNestaEscola) : If Not value Then SetColumnValue(Columns.AbonadoNestaEscola, Nothing) Else If value And o Is Nothing Then SetColumnValue(Columns.AbonadoNestaEscola, False)
            End Set
        End Property

        ''' <summary>
        ''' Nullable Int32 column exposed as a plain integer and written as the TipoVencEscaloes
        ''' attribute. A null column is therefore written as 0.
        ''' </summary>
        <XmlAttribute("TipoVencEscaloes")> _
        Public Property TipoVencEscaloes() As Int32
            Get
                If Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.TipoVencEscaloes) Is Nothing Then
                    ' Nothing converted to Int32 is 0, so a null column reads 0, the same as a
                    ' stored 0.
                    Return Nothing
                Else
                    Return Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.TipoVencEscaloes)
                End If
            End Get
            Set(ByVal value As Int32)
                ' Any assigned integer, including 0, makes the column non-null and
                ' TipoVencEscaloesHasValue True.
                SetColumnValue(Columns.TipoVencEscaloes, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property TipoVencEscaloesHasValue() As Boolean
            Get
                ' Checks the raw nullable value, the only way to tell a stored 0 from null for
                ' this column.
                Return If(Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.TipoVencEscaloes) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                ' False stores null. True on a null column stores 0, and True on a column already
                ' holding, say, 3 leaves the 3 in place.
                Dim o = Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.TipoVencEscaloes) : If Not value Then SetColumnValue(Columns.TipoVencEscaloes, Nothing) Else If value And o Is Nothing Then SetColumnValue(Columns.TipoVencEscaloes, 0)
            End Set
        End Property

        ''' <summary>
        ''' String column with no HasValue partner. The getter returns whatever the column holds,
        ''' with no default substituted.
        ''' </summary>
        <XmlAttribute("NumArquivo")> _
        Public Property NumArquivo() As String
            Get
                Return Me.GetColumnValue(Of System.String)(Columns.NumArquivo)
            End Get
            Set(ByVal value As String)
                ' The assigned string is handed to SetColumnValue unchanged, Nothing included.
                SetColumnValue(Columns.NumArquivo, value)
            End Set
        End Property

        ''' <summary>
        ''' Same null-to-0 mapping as TipoVencEscaloes; Integer here is the same type as Int32.
        ''' </summary>
        <XmlAttribute("SegundoVinculo")> _
        Public Property SegundoVinculo() As Integer
            Get
                If Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.SegundoVinculo) Is Nothing Then
                    ' Null reads as 0 through the implicit conversion of Nothing to Integer.
                    Return Nothing
                Else
                    Return Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.SegundoVinculo)
                End If
            End Get
            Set(ByVal value As Integer)
                ' Assigning any Integer makes the column non-null.
                SetColumnValue(Columns.SegundoVinculo, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property SegundoVinculoHasValue() As Boolean
            Get
                ' The only accessor that shows whether SegundoVinculo is null, since the value
                ' property reads 0 either way.
                Return If(Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.SegundoVinculo) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                ' Turning the flag on for a null column stores 0. The getter then returns exactly
                ' what it returned for null, and only HasValue shows the change.
                Dim o = Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.SegundoVinculo) : If Not value Then SetColumnValue(Columns.SegundoVinculo, Nothing) Else If value And o Is Nothing Then SetColumnValue(Columns.SegundoVinculo, 0)
            End Set
        End Property

        ''' <summary>
        ''' CLPre and the CL1Ciclo, CL2Ciclo, CL3Ciclo and CLSec properties below share one shape: a
        ''' nullable Int32 column that reads 0 when null, an XML attribute named after the property,
        ''' and an XmlIgnore HasValue toggle.
        ''' </summary>
        <XmlAttribute("CLPre")> _
        Public Property CLPre() As Integer
            Get
                If Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.CLPre) Is Nothing Then
                    ' Null becomes 0 here, so a serialized CLPre of 0 may stand for either null or
                    ' a stored 0.
                    Return Nothing
                Else
                    Return Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.CLPre)
                End If
            End Get
            Set(ByVal value As Integer)
                ' Stores the integer as given, so the column stops being null.
                SetColumnValue(Columns.CLPre, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property CLPreHasValue() As Boolean
            Get
                ' True whenever CLPre holds any number, 0 included.
                Return If(Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.CLPre) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                ' False writes null. True seeds 0 only if the column is null, so an existing CLPre
                ' of 2 survives.
                Dim o = Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.CLPre) : If Not value Then SetColumnValue(Columns.CLPre, Nothing) Else If value And o Is Nothing Then SetColumnValue(Columns.CLPre, 0)
            End Set
        End Property

        ''' <summary>
        ''' Integer view of CL1Ciclo with null read as 0.
        ''' </summary>
        <XmlAttribute("CL1Ciclo")> _
        Public Property CL1Ciclo() As Integer
            Get
                If Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.CL1Ciclo) Is Nothing Then
                    ' Nothing converted to Integer gives 0.
                    Return Nothing
                Else
                    Return Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.CL1Ciclo)
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.CL1Ciclo, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property CL1CicloHasValue() As Boolean
            Get
                ' Reports null versus non-null for CL1Ciclo independently of its numeric value.
                Return If(Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.CL1Ciclo) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                ' Clearing writes null; enabling seeds 0 only on a null column.
                Dim o = Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.CL1Ciclo) : If Not value Then SetColumnValue(Columns.CL1Ciclo, Nothing) Else If value And o Is Nothing Then SetColumnValue(Columns.CL1Ciclo, 0)
            End Set
        End Property

        ''' <summary>
        ''' Integer view of CL2Ciclo, following the same null-to-0 rule.
        ''' </summary>
        <XmlAttribute("CL2Ciclo")> _
        Public Property CL2Ciclo() As Integer
            Get
                If Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.CL2Ciclo) Is Nothing Then
                    Return Nothing
                Else
                    Return Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.CL2Ciclo)
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.CL2Ciclo, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property CL2CicloHasValue() As Boolean
            Get
                ' False only when CL2Ciclo is null.
                Return If(Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.CL2Ciclo) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                ' Enabling keeps a stored CL2Ciclo such as 4 and seeds 0 only for null.
                Dim o = Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.CL2Ciclo) : If Not value Then SetColumnValue(Columns.CL2Ciclo, Nothing) Else If value And o Is Nothing Then SetColumnValue(Columns.CL2Ciclo, 0)
            End Set
        End Property

        ''' <summary>
        ''' Integer view of CL3Ciclo with null read as 0.
        ''' </summary>
        <XmlAttribute("CL3Ciclo")> _
        Public Property CL3Ciclo() As Integer
            Get
                If Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.CL3Ciclo) Is Nothing Then
                    Return Nothing
                Else
                    Return Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.CL3Ciclo)
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.CL3Ciclo, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property CL3CicloHasValue() As Boolean
            Get
                Return If(Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.CL3Ciclo) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                ' Same clear or seed rule: False writes null, True writes 0 only on a null column.
                Dim o = Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.CL3Ciclo) : If Not value Then SetColumnValue(Columns.CL3Ciclo, Nothing) Else If value And o Is Nothing Then SetColumnValue(Columns.CL3Ciclo, 0)
            End Set
        End Property

        ''' <summary>
        ''' Integer view of CLSec with null read as 0.
        ''' </summary>
        <XmlAttribute("CLSec")> _
        Public Property CLSec() As Integer
            Get
                If Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.CLSec) Is Nothing Then
                    Return Nothing
                Else
                    Return Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.CLSec)
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.CLSec, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property CLSecHasValue() As Boolean
            Get
                ' Distinguishes a null CLSec from a stored 0.
                Return If(Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.CLSec) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                ' False writes null; True seeds 0 on a null column and leaves any other stored
                ' value alone.
                Dim o = Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.CLSec) : If Not value Then SetColumnValue(Columns.CLSec, Nothing) Else If value And o Is Nothing Then SetColumnValue(Columns.CLSec, 0)
            End Set
        End Property

        ''' <summary>
        ''' Integer column read as 0 when null. A stored 0 and a null column both read 0, so
        ''' TipoADSEHasValue must be checked to tell them apart.
        ''' </summary>
        <XmlAttribute("TipoADSE")> _
        Public Property TipoADSE() As Integer
            Get
                If Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.TipoADSE) Is Nothing Then
                    Return Nothing
                Else
                    Return Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.TipoADSE)
                End If
            End Get
            Set(ByVal value As Integer)
                ' Any assignment, 0 included, turns the column non-null.
                SetColumnValue(Columns.TipoADSE, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property TipoADSEHasValue() As Boolean
            Get
                Return If(Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.TipoADSE) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                ' Clearing writes null; enabling seeds 0 only on a null column.
                Dim o = Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.TipoADSE) : If Not value Then SetColumnValue(Columns.TipoADSE, Nothing) Else If value And o Is Nothing Then SetColumnValue(Columns.TipoADSE, 0)
            End Set
        End Property

        ''' <summary>
        ''' ApoioPre and the Apoio1Ciclo, Apoio2Ciclo, Apoio3Ciclo and ApoioSec properties below
        ''' repeat the CLPre shape: nullable Int32, 0 when null, attribute named after the property,
        ''' and a HasValue toggle.
        ''' </summary>
        <XmlAttribute("ApoioPre")> _
        Public Property ApoioPre() As Integer
            Get
                If Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.ApoioPre) Is Nothing Then
                    Return Nothing
                Else
                    Return Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.ApoioPre)
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.ApoioPre, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property ApoioPreHasValue() As Boolean
            Get
                ' True for any stored ApoioPre, 0 included.
                Return If(Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.ApoioPre) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                ' False writes null. True on a null column writes 0, and an existing value such as
                ' 1 is kept.
                Dim o = Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.ApoioPre) : If Not value Then SetColumnValue(Columns.ApoioPre, Nothing) Else If value And o Is Nothing Then SetColumnValue(Columns.ApoioPre, 0)
            End Set
        End Property

        ''' <summary>
        ''' Integer view of Apoio1Ciclo with null read as 0.
        ''' </summary>
        <XmlAttribute("Apoio1Ciclo")> _
        Public Property Apoio1Ciclo() As Integer
            Get
                If Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.Apoio1Ciclo) Is Nothing Then
                    Return Nothing
                Else
                    Return Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.Apoio1Ciclo)
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Apoio1Ciclo, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property Apoio1CicloHasValue() As Boolean
            Get
                Return If(Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.Apoio1Ciclo) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                ' Clearing writes null; enabling seeds 0 only when the column is null.
                Dim o = Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.Apoio1Ciclo) : If Not value Then SetColumnValue(Columns.Apoio1Ciclo, Nothing) Else If value And o Is Nothing Then SetColumnValue(Columns.Apoio1Ciclo, 0)
            End Set
        End Property

        ''' <summary>
        ''' Integer view of Apoio2Ciclo with null read as 0.
        ''' </summary>
        <XmlAttribute("Apoio2Ciclo")> _
        Public Property Apoio2Ciclo() As Integer
            Get
                If Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.Apoio2Ciclo) Is Nothing Then
                    Return Nothing
                Else
                    Return Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.Apoio2Ciclo)
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Apoio2Ciclo, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property Apoio2CicloHasValue() As Boolean
            Get
                Return If(Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.Apoio2Ciclo) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                ' Clearing writes null; enabling seeds 0 only when the column is null.
                Dim o = Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.Apoio2Ciclo) : If Not value Then SetColumnValue(Columns.Apoio2Ciclo, Nothing) Else If value And o Is Nothing Then SetColumnValue(Columns.Apoio2Ciclo, 0)
            End Set
        End Property

        ''' <summary>
        ''' Integer view of Apoio3Ciclo with null read as 0.
        ''' </summary>
        <XmlAttribute("Apoio3Ciclo")> _
        Public Property Apoio3Ciclo() As Integer
            Get
                If Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.Apoio3Ciclo) Is Nothing Then
                    Return Nothing
                Else
                    Return Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.Apoio3Ciclo)
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Apoio3Ciclo, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property Apoio3CicloHasValue() As Boolean
            Get
                Return If(Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.Apoio3Ciclo) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                ' Clearing writes null; enabling seeds 0 only when the column is null.
                Dim o = Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.Apoio3Ciclo) : If Not value Then SetColumnValue(Columns.Apoio3Ciclo, Nothing) Else If value And o Is Nothing Then SetColumnValue(Columns.Apoio3Ciclo, 0)
            End Set
        End Property

        ''' <summary>
        ''' Integer view of ApoioSec with null read as 0.
        ''' </summary>
        <XmlAttribute("ApoioSec")> _
        Public Property ApoioSec() As Integer
            Get
                If Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.ApoioSec) Is Nothing Then
                    Return Nothing
                Else
                    Return Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.ApoioSec)
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.ApoioSec, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property ApoioSecHasValue() As Boolean
            Get
                Return If(Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.ApoioSec) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                ' Clearing writes null; enabling seeds 0 only when the column is null.
                Dim o = Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.ApoioSec) : If Not value Then SetColumnValue(Columns.ApoioSec, Nothing) Else If value And o Is Nothing Then SetColumnValue(Columns.ApoioSec, 0)
            End Set
        End Property

        ''' <summary>
        ''' DateTime column. A null column reads as 1 January 1900 rather than the DateTime default,
        ''' and that date is what the InicioContrato attribute carries when the column is null.
        ''' </summary>
        <XmlAttribute("InicioContrato")> _
        Public Property InicioContrato() As DateTime
            Get
                If Me.GetColumnValue(Of Nullable(Of System.DateTime))(Columns.InicioContrato) Is Nothing Then
                    ' A new 1900-01-01 00:00 value is built on each null read, and it compares
                    ' equal to a stored 1900-01-01. InicioContratoHasValue separates the two.
                    Return New DateTime(1900, 1, 1)
                Else
                    Return Me.GetColumnValue(Of Nullable(Of System.DateTime))(Columns.InicioContrato)
                End If
            End Get
            Set(ByVal value As DateTime)
                ' Storing the 1900-01-01 date makes the column non-null, even though the getter
                ' then reads the same as it does for null.
                SetColumnValue(Columns.InicioContrato, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property InicioContratoHasValue() As Boolean
            Get
                Return If(Me.GetColumnValue(Of Nullable(Of System.DateTime))(Columns.InicioContrato) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                ' Seeds a null column with the same 1900-01-01 date the getter reports for null,
                ' so turning the flag on changes nothing seen through InicioContrato. Only the
                ' column stops being null.
                Dim o = Me.GetColumnValue(Of Nullable(Of System.DateTime))(Columns.InicioContrato) : If Not value Then SetColumnValue(Columns.InicioContrato, Nothing) Else If value And o Is Nothing Then SetColumnValue(Columns.InicioContrato, New DateTime(1900, 1, 1))
            End Set
        End Property

        ''' <summary>
        ''' Same date handling as InicioContrato: a null column reads and serializes as 1 January
        ''' 1900.
        ''' </summary>
        <XmlAttribute("TermoContrato")> _
        Public Property TermoContrato() As DateTime
            Get
                If Me.GetColumnValue(Of Nullable(Of System.DateTime))(Columns.TermoContrato) Is Nothing Then
                    ' Fixed date returned for null, indistinguishable from a stored 1900-01-01
                    ' without TermoContratoHasValue.
                    Return New DateTime(1900, 1, 1)
                Else
                    Return Me.GetColumnValue(Of Nullable(Of System.DateTime))(Columns.TermoContrato)
                End If
            End Get
            Set(ByVal value As DateTime)
                SetColumnValue(Columns.TermoContrato, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property TermoContratoHasValue() As Boolean
            Get
                ' True for any stored date, including 1900-01-01.
                Return If(Me.GetColumnValue(Of Nullable(Of System.DateTime))(Columns.TermoContrato) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                ' False writes null. True seeds 1900-01-01 only on a null column and keeps any
                ' existing end date.
                Dim o = Me.GetColumnValue(Of Nullable(Of System.DateTime))(Columns.TermoContrato) : If Not value Then SetColumnValue(Columns.TermoContrato, Nothing) Else If value And o Is Nothing Then SetColumnValue(Columns.TermoContrato, New DateTime(1900, 1, 1))
            End Set
        End Property

        ''' <summary>
        ''' String column with no HasValue partner; the stored text is returned without a default.
        ''' </summary>
        <XmlAttribute("CodProvimentoME")> _
        Public Property CodProvimentoME() As String
            Get
                Return Me.GetColumnValue(Of System.String)(Columns.CodProvimentoME)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.CodProvimentoME, value)
            End Set
        End Property

        ''' <summary>
        ''' Nullable Int32 read as 0 when null and written as the IDNovaCategoriaME attribute.
        ''' </summary>
        <XmlAttribute("IDNovaCategoriaME")> _
        Public Property IDNovaCategoriaME() As Integer
            Get
                If Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.IDNovaCategoriaME) Is Nothing Then
                    ' A null column yields 0 through the conversion of Nothing to Integer.
                    Return Nothing
                Else
                    Return Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.IDNovaCategoriaME)
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.IDNovaCategoriaME, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property IDNovaCategoriaMEHasValue() As Boolean
            Get
                Return If(Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.IDNovaCategoriaME) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                ' Clearing writes null; enabling seeds 0 only when the column is null.
                Dim o = Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.IDNovaCategoriaME) : If Not value Then SetColumnValue(Columns.IDNovaCategoriaME, Nothing) Else If value And o Is Nothing Then SetColumnValue(Columns.IDNovaCategoriaME, 0)
            End Set
        End Property

        ''' <summary>
        ''' Double column. A null column reads as 0.0 because Nothing converts to Double's default.
        ''' </summary>
        <XmlAttribute("VencBaseNovaCategoriaME")> _
        Public Property VencBaseNovaCategoriaME() As Double
            Get
                If Me.GetColumnValue(Of Nullable(Of System.Double))(Columns.VencBaseNovaCategoriaME) Is Nothing Then
                    Return Nothing
                Else
                    ' The non-null nullable Double is converted to a plain Double on return.
                    Return Me.GetColumnValue(Of Nullable(Of System.Double))(Columns.VencBaseNovaCategoriaME)
                End If
            End Get
            Set(ByVal value As Double)
                SetColumnValue(Columns.VencBaseNovaCategoriaME, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property VencBaseNovaCategoriaMEHasValue() As Boolean
            Get
                ' Needed to tell a stored 0.0 from a null column, since both read 0.0.
                Return If(Me.GetColumnValue(Of Nullable(Of System.Double))(Columns.VencBaseNovaCategoriaME) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                ' False writes null. True on a null column stores 0, and a stored amount such as
                ' 1234.5 is left untouched.
                Dim o = Me.GetColumnValue(Of Nullable(Of System.Double))(Columns.VencBaseNovaCategoriaME) : If Not value Then SetColumnValue(Columns.VencBaseNovaCategoriaME, Nothing) Else If value And o Is Nothing Then SetColumnValue(Columns.VencBaseNovaCategoriaME, 0)
            End Set
        End Property

        ''' <summary>
        ''' Nullable Int32 read as 0 when null and written as the TaxaSSAntiga attribute.
        ''' </summary>
        <XmlAttribute("TaxaSSAntiga")> _
        Public Property TaxaSSAntiga() As Integer
            Get
                If Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.TaxaSSAntiga) Is Nothing Then
                    Return Nothing
                Else
                    Return Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.TaxaSSAntiga)
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.TaxaSSAntiga, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property TaxaSSAntigaHasValue() As Boolean
            Get
                Return If(Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.TaxaSSAntiga) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                ' Clearing writes null; enabling seeds 0 only when the column is null.
                Dim o = Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.TaxaSSAntiga) : If Not value Then SetColumnValue(Columns.TaxaSSAntiga, Nothing) Else If value And o Is Nothing Then SetColumnValue(Columns.TaxaSSAntiga, 0)
            End Set
        End Property

        ''' <summary>
        ''' Nullable Int32 read as 0 when null. The XML attribute name keeps the _Me suffix exactly
        ''' as written.
        ''' </summary>
        <XmlAttribute("TipoIdentificacao_Me")> _
        Public Property TipoIdentificacao_Me() As Integer
            Get
                If Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.TipoIdentificacao_Me) Is Nothing Then
                    Return Nothing
                Else
                    Return Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.TipoIdentificacao_Me)
                End If
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.TipoIdentificacao_Me, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property TipoIdentificacao_MeHasValue() As Boolean
            Get
                Return If(Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.TipoIdentificacao_Me) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                ' Clearing writes null; enabling seeds 0 only when the column is null.
                Dim o = Me.GetColumnValue(Of Nullable(Of System.Int32))(Columns.TipoIdentificacao_Me) : If Not value Then SetColumnValue(Columns.TipoIdentificacao_Me, Nothing) Else If value And o Is Nothing Then SetColumnValue(Columns.TipoIdentificacao_Me, 0)
            End Set
        End Property

        ''' <summary>
        ''' String column with no HasValue partner; the getter returns the stored text as is.
        ''' </summary>
        <XmlAttribute("NumeroIdentificacao_Me")> _
        Public Property NumeroIdentificacao_Me() As String
            Get
                Return Me.GetColumnValue(Of System.String)(Columns.NumeroIdentificacao_Me)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.NumeroIdentificacao_Me, value)
            End Set
        End Property

        ''' <summary>
        ''' Boolean column with the same rules as AbonadoNestaEscola: null reads as False, and that
        ''' False is what gets serialized.
        ''' </summary>
        <XmlAttribute("VencimentoPOPH")> _
        Public Property VencimentoPOPH() As Boolean
            Get
                If Me.GetColumnValue(Of Nullable(Of System.Boolean))(Columns.VencimentoPOPH) Is Nothing Then
                    ' Nothing converted to Boolean is False, so only VencimentoPOPHHasValue shows
                    ' whether the column is null.
                    Return Nothing
                Else
                    Return Me.GetColumnValue(Of Nullable(Of System.Boolean))(Columns.VencimentoPOPH)
                End If
            End Get
            Set(ByVal value As Boolean)
                ' Assigning either True or False makes the column non-null.
                SetColumnValue(Columns.VencimentoPOPH, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property VencimentoPOPHHasValue() As Boolean
            Get
                Return If(Me.GetColumnValue(Of Nullable(Of System.Boolean))(Columns.VencimentoPOPH) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                ' Enabling on a null column seeds False, and a stored True is kept. Clearing
                ' writes null.
                Dim o = Me.GetColumnValue(Of Nullable(Of System.Boolean))(Columns.VencimentoPOPH) : If Not value Then SetColumnValue(Columns.VencimentoPOPH, Nothing) Else If value And o Is Nothing Then SetColumnValue(Columns.VencimentoPOPH, False)
            End Set
        End Property

#End Region

    End Class
End Namespace
