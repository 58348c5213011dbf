' Exposes columns of the Pessoal record, a SubSonic ActiveRecord, as typed properties that read
' and write through the base class's GetColumnValue and SetColumnValue. Numeric, date and Boolean
' columns are read as nullables, and a null becomes a fixed default: 0, 1 January 1900 or False.
' Paired HasValue properties report whether a column is null and let a caller clear it, or give it
' that same default. The HasValue properties are kept out of XML serialization, while the typed
' properties are written as XML attributes. String columns pass through unchanged, so they can
' return Nothing. No state is held here beyond the column values the base class keeps.
Imports System.Xml.Serialization
Imports SubSonic

Namespace DALGESTREC
	Partial Public Class Pessoal
		Inherits ActiveRecord(Of Pessoal)

        ''' <summary>
        ''' Excluded from XML, so a serialized record does not carry whether Caixa_Me is null; only
        ''' the column value decides this flag.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Caixa_MeHasValue() As Boolean
            Get
                ' Reads the column as Nullable(Of Double) and compares it to Nothing, so True
                ' means the column holds any number, including 0.
                Return If(GetColumnValue(Of System.Nullable(Of Double))(Columns.Caixa_Me) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                ' Setting False clears the column to null whatever it held, so a later typed read
                ' gives the default rather than the old number.
                If Not value Then
                    SetColumnValue(Columns.Caixa_Me, Nothing)
                ElseIf value And GetColumnValue(Of System.Nullable(Of Double))(Columns.Caixa_Me) Is Nothing Then
                    ' Reached only when True is set and the column is null. An existing value such
                    ' as 12.5 is left untouched, while a null becomes 0 so the flag reads True
                    ' afterwards.
                    SetColumnValue(Columns.Caixa_Me, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' XmlSerializer writes a Double attribute whatever its value, so a null Caixa_Mf appears
        ''' in XML as 0 and reads back as a stored 0.
        ''' </summary>
        <XmlAttribute("Caixa_Mf")> _
        Public Property Caixa_Mf() As Double
            Get
                ' The two-argument If returns the nullable's value when present and CDbl(0)
                ' otherwise. For example, a null column reads 0 and a stored 3.5 reads 3.5, so
                ' Caixa_MfHasValue is the only way to tell null from zero.
                Return If(GetColumnValue(Of System.Nullable(Of Double))(Columns.Caixa_Mf), CDbl(0))
            End Get
            Set(ByVal value As Double)
                ' Any assignment stores a non-null number, so Caixa_MfHasValue becomes True even
                ' when the value assigned is 0.
                SetColumnValue(Columns.Caixa_Mf, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property Caixa_MfHasValue() As Boolean
            Get
                ' True whenever Caixa_Mf holds a number; it does not depend on the number being
                ' non-zero.
                Return If(GetColumnValue(Of System.Nullable(Of Double))(Columns.Caixa_Mf) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                If Not value Then
                    ' Clearing to null here makes Caixa_Mf read 0 again, the same as an unset
                    ' column.
                    SetColumnValue(Columns.Caixa_Mf, Nothing)
                ElseIf value And GetColumnValue(Of System.Nullable(Of Double))(Columns.Caixa_Mf) Is Nothing Then
                    ' Setting the flag to True twice is harmless, because the second call finds a
                    ' value and changes nothing.
                    SetColumnValue(Columns.Caixa_Mf, 0)
                End If
            End Set
        End Property

        <XmlAttribute("Seguro")> _
        Public Property Seguro() As Double
            Get
                ' A null Seguro reads as 0 through the same coalescing as Caixa_Mf, so totals that
                ' add this property treat a missing amount as zero.
                Return If(GetColumnValue(Of System.Nullable(Of Double))(Columns.Seguro), CDbl(0))
            End Get
            Set(ByVal value As Double)
                ' Writing 0 here differs from clearing: the column holds 0 and SeguroHasValue
                ' reads True.
                SetColumnValue(Columns.Seguro, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property SeguroHasValue() As Boolean
            Get
                ' Distinguishes a null Seguro from a stored 0, which the getter above returns
                ' identically.
                Return If(GetColumnValue(Of System.Nullable(Of Double))(Columns.Seguro) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                If Not value Then
                    SetColumnValue(Columns.Seguro, Nothing)
                ElseIf value And GetColumnValue(Of System.Nullable(Of Double))(Columns.Seguro) Is Nothing Then
                    ' Only fills a null; a stored Seguro of any value survives setting this flag
                    ' to True.
                    SetColumnValue(Columns.Seguro, 0)
                End If
            End Set
        End Property

        <XmlAttribute("SEGURO2")> _
        Public Property SEGURO2() As Double
            Get
                ' SEGURO2 follows the same null-to-0 rule as Seguro, but it is a separate column
                ' with its own flag.
                Return If(GetColumnValue(Of System.Nullable(Of Double))(Columns.SEGURO2), CDbl(0))
            End Get
            Set(ByVal value As Double)
                SetColumnValue(Columns.SEGURO2, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property SEGURO2HasValue() As Boolean
            Get
                ' True when SEGURO2 holds a number; the state of Seguro plays no part.
                Return If(GetColumnValue(Of System.Nullable(Of Double))(Columns.SEGURO2) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                If Not value Then
                    ' Setting False nulls only SEGURO2; Seguro keeps its value.
                    SetColumnValue(Columns.SEGURO2, Nothing)
                ElseIf value And GetColumnValue(Of System.Nullable(Of Double))(Columns.SEGURO2) Is Nothing Then
                    SetColumnValue(Columns.SEGURO2, 0)
                End If
            End Set
        End Property

        <XmlAttribute("Sindicato")> _
        Public Property Sindicato() As Double
            Get
                ' A null Sindicato reads as 0.
                Return If(GetColumnValue(Of System.Nullable(Of Double))(Columns.Sindicato), CDbl(0))
            End Get
            Set(ByVal value As Double)
                SetColumnValue(Columns.Sindicato, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property SindicatoHasValue() As Boolean
            Get
                ' The flag is the only way to see that no Sindicato amount was recorded.
                Return If(GetColumnValue(Of System.Nullable(Of Double))(Columns.Sindicato) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                If Not value Then
                    SetColumnValue(Columns.Sindicato, Nothing)
                ElseIf value And GetColumnValue(Of System.Nullable(Of Double))(Columns.Sindicato) Is Nothing Then
                    ' Gives a null Sindicato the value 0, which the getter already showed, so only
                    ' the flag's reading changes.
                    SetColumnValue(Columns.Sindicato, 0)
                End If
            End Set
        End Property

        <XmlAttribute("Num_Sindic")> _
        Public Property Num_Sindic() As Double
            Get
                ' Num_Sindic is stored as a Double and read with the same 0 default as the
                ' amounts, so a null reads as 0.
                Return If(GetColumnValue(Of System.Nullable(Of Double))(Columns.Num_Sindic), CDbl(0))
            End Get
            Set(ByVal value As Double)
                SetColumnValue(Columns.Num_Sindic, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property Num_SindicHasValue() As Boolean
            Get
                ' True for any stored Num_Sindic, including 0.
                Return If(GetColumnValue(Of System.Nullable(Of Double))(Columns.Num_Sindic) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                If Not value Then
                    SetColumnValue(Columns.Num_Sindic, Nothing)
                ElseIf value And GetColumnValue(Of System.Nullable(Of Double))(Columns.Num_Sindic) Is Nothing Then
                    ' A null Num_Sindic becomes 0 here, so after setting True the getter and the
                    ' flag agree that 0 is stored.
                    SetColumnValue(Columns.Num_Sindic, 0)
                End If
            End Set
        End Property

        <XmlAttribute("Datatc")> _
        Public Property Datatc() As DateTime
            Get
                ' A null date reads as 1 January 1900, not DateTime.MinValue, so a check against
                ' MinValue will not catch a missing Datatc; DatatcHasValue does.
                Return If(GetColumnValue(Of System.Nullable(Of DateTime))(Columns.Datatc), New DateTime(1900, 1, 1))
            End Get
            Set(ByVal value As DateTime)
                ' Storing any DateTime, including 1 January 1900, makes DatatcHasValue read True.
                SetColumnValue(Columns.Datatc, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property DatatcHasValue() As Boolean
            Get
                ' Null test on the date column; it is independent of the string column DATATC1.
                Return If(GetColumnValue(Of System.Nullable(Of DateTime))(Columns.Datatc) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                If Not value Then
                    ' Clearing makes Datatc read 1 January 1900 again.
                    SetColumnValue(Columns.Datatc, Nothing)
                ElseIf value And GetColumnValue(Of System.Nullable(Of DateTime))(Columns.Datatc) Is Nothing Then
                    ' The date filled in matches the getter's default, so Datatc reads the same
                    ' before and after, and only DatatcHasValue changes from False to True.
                    SetColumnValue(Columns.Datatc, CType(New DateTime(1900, 1, 1), DateTime))
                End If
            End Set
        End Property

        <XmlAttribute("Datasai")> _
        Public Property Datasai() As DateTime
            Get
                ' Datasai uses the same 1900 default, so comparing it with another date that also
                ' defaulted gives equality for two missing values.
                Return If(GetColumnValue(Of System.Nullable(Of DateTime))(Columns.Datasai), New DateTime(1900, 1, 1))
            End Get
            Set(ByVal value As DateTime)
                SetColumnValue(Columns.Datasai, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property DatasaiHasValue() As Boolean
            Get
                ' True only when Datasai is stored; check it before treating the date as real.
                Return If(GetColumnValue(Of System.Nullable(Of DateTime))(Columns.Datasai) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                If Not value Then
                    SetColumnValue(Columns.Datasai, Nothing)
                ElseIf value And GetColumnValue(Of System.Nullable(Of DateTime))(Columns.Datasai) Is Nothing Then
                    ' A null Datasai becomes 1 January 1900; a stored date is kept.
                    SetColumnValue(Columns.Datasai, CType(New DateTime(1900, 1, 1), DateTime))
                End If
            End Set
        End Property

        <XmlAttribute("Datainic")> _
        Public Property Datainic() As DateTime
            Get
                ' A null Datainic reads as 1 January 1900, the same value the flag setter stores.
                Return If(GetColumnValue(Of System.Nullable(Of DateTime))(Columns.Datainic), New DateTime(1900, 1, 1))
            End Get
            Set(ByVal value As DateTime)
                SetColumnValue(Columns.Datainic, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property DatainicHasValue() As Boolean
            Get
                ' Null test for Datainic.
                Return If(GetColumnValue(Of System.Nullable(Of DateTime))(Columns.Datainic) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                If Not value Then
                    SetColumnValue(Columns.Datainic, Nothing)
                ElseIf value And GetColumnValue(Of System.Nullable(Of DateTime))(Columns.Datainic) Is Nothing Then
                    ' Fills only a null Datainic, using the getter's default date.
                    SetColumnValue(Columns.Datainic, CType(New DateTime(1900, 1, 1), DateTime))
                End If
            End Set
        End Property

        <XmlAttribute("DATATC1")> _
        Public Property DATATC1() As String
            Get
                ' DATATC1 is returned as stored with no default, so a null column gives Nothing.
                ' These accessors do not copy values between DATATC1 and Datatc.
                Return GetColumnValue(Of String)(Columns.DATATC1)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.DATATC1, value)
            End Set
        End Property

        <XmlAttribute("DATASAI1")> _
        Public Property DATASAI1() As String
            Get
                ' May return Nothing; no conversion to or from Datasai happens here.
                Return GetColumnValue(Of String)(Columns.DATASAI1)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.DATASAI1, value)
            End Set
        End Property

        <XmlAttribute("DATAINIC1")> _
        Public Property DATAINIC1() As String
            Get
                ' May return Nothing; it is independent of the Datainic date column.
                Return GetColumnValue(Of String)(Columns.DATAINIC1)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.DATAINIC1, value)
            End Set
        End Property

        <XmlAttribute("Situac")> _
        Public Property Situac() As String
            Get
                ' Situac text as stored, Nothing when null.
                Return GetColumnValue(Of String)(Columns.Situac)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Situac, value)
            End Set
        End Property

        <XmlAttribute("Obs")> _
        Public Property Obs() As String
            Get
                ' Obs text as stored, Nothing when null.
                Return GetColumnValue(Of String)(Columns.Obs)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Obs, value)
            End Set
        End Property

        <XmlAttribute("Id_EstadoCivil")> _
        Public Property Id_EstadoCivil() As Int32
            Get
                ' A null id reads as 0, so an id of 0 can mean a null column, a column set by the
                ' flag below, or a stored 0; only Id_EstadoCivilHasValue separates the first case.
                Return If(GetColumnValue(Of System.Nullable(Of Int32))(Columns.Id_EstadoCivil), CInt(0))
            End Get
            Set(ByVal value As Int32)
                SetColumnValue(Columns.Id_EstadoCivil, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property Id_EstadoCivilHasValue() As Boolean
            Get
                ' True whenever Id_EstadoCivil is stored, even as 0.
                Return If(GetColumnValue(Of System.Nullable(Of Int32))(Columns.Id_EstadoCivil) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                If Not value Then
                    SetColumnValue(Columns.Id_EstadoCivil, Nothing)
                ElseIf value And GetColumnValue(Of System.Nullable(Of Int32))(Columns.Id_EstadoCivil) Is Nothing Then
                    ' CType(0, Int32) passes an Integer so the stored default has the integer type
                    ' the getter reads back.
                    SetColumnValue(Columns.Id_EstadoCivil, CType(0, Int32))
                End If
            End Set
        End Property

        <XmlAttribute("Id_CodPostal")> _
        Public Property Id_CodPostal() As Int32
            Get
                ' A null postal-code id reads as 0, the same default used by the other integer
                ' ids.
                Return If(GetColumnValue(Of System.Nullable(Of Int32))(Columns.Id_CodPostal), CInt(0))
            End Get
            Set(ByVal value As Int32)
                SetColumnValue(Columns.Id_CodPostal, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property Id_CodPostalHasValue() As Boolean
            Get
                ' Null test for Id_CodPostal.
                Return If(GetColumnValue(Of System.Nullable(Of Int32))(Columns.Id_CodPostal) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                If Not value Then
                    SetColumnValue(Columns.Id_CodPostal, Nothing)
                ElseIf value And GetColumnValue(Of System.Nullable(Of Int32))(Columns.Id_CodPostal) Is Nothing Then
                    ' A null Id_CodPostal becomes 0; a stored id is kept.
                    SetColumnValue(Columns.Id_CodPostal, CType(0, Int32))
                End If
            End Set
        End Property

        <XmlAttribute("Id_Arquivo")> _
        Public Property Id_Arquivo() As Int32
            Get
                ' A null Id_Arquivo reads as 0.
                Return If(GetColumnValue(Of System.Nullable(Of Int32))(Columns.Id_Arquivo), CInt(0))
            End Get
            Set(ByVal value As Int32)
                SetColumnValue(Columns.Id_Arquivo, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property Id_ArquivoHasValue() As Boolean
            Get
                ' True whenever Id_Arquivo is stored, even as 0.
                Return If(GetColumnValue(Of System.Nullable(Of Int32))(Columns.Id_Arquivo) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                If Not value Then
                    SetColumnValue(Columns.Id_Arquivo, Nothing)
                ElseIf value And GetColumnValue(Of System.Nullable(Of Int32))(Columns.Id_Arquivo) Is Nothing Then
                    ' A null Id_Arquivo becomes 0 only when the column was null.
                    SetColumnValue(Columns.Id_Arquivo, CType(0, Int32))
                End If
            End Set
        End Property

        <XmlAttribute("Id_FuncResponsavel")> _
        Public Property Id_FuncResponsavel() As Int32
            Get
                ' A null Id_FuncResponsavel reads as 0.
                Return If(GetColumnValue(Of System.Nullable(Of Int32))(Columns.Id_FuncResponsavel), CInt(0))
            End Get
            Set(ByVal value As Int32)
                SetColumnValue(Columns.Id_FuncResponsavel, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property Id_FuncResponsavelHasValue() As Boolean
            Get
                ' Null test for Id_FuncResponsavel.
                Return If(GetColumnValue(Of System.Nullable(Of Int32))(Columns.Id_FuncResponsavel) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                If Not value Then
                    SetColumnValue(Columns.Id_FuncResponsavel, Nothing)
                ElseIf value And GetColumnValue(Of System.Nullable(Of Int32))(Columns.Id_FuncResponsavel) Is Nothing Then
                    ' Integer default of 0, stored only over a null.
                    SetColumnValue(Columns.Id_FuncResponsavel, CType(0, Int32))
                End If
            End Set
        End Property

        <XmlAttribute("Activo")> _
        Public Property Activo() As Boolean
            Get
                ' CBool(0) is False, so a null Activo reads as not active; ActivoHasValue is the
                ' only way to see that nothing was recorded.
                Return If(GetColumnValue(Of System.Nullable(Of Boolean))(Columns.Activo), CBool(0))
            End Get
            Set(ByVal value As Boolean)
                SetColumnValue(Columns.Activo, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property ActivoHasValue() As Boolean
            Get
                ' True when Activo holds either True or False.
                Return If(GetColumnValue(Of System.Nullable(Of Boolean))(Columns.Activo) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                If Not value Then
                    SetColumnValue(Columns.Activo, Nothing)
                ElseIf value And GetColumnValue(Of System.Nullable(Of Boolean))(Columns.Activo) Is Nothing Then
                    ' A null becomes False, matching what the getter already returned, so only the
                    ' flag changes.
                    SetColumnValue(Columns.Activo, CType(False, Boolean))
                End If
            End Set
        End Property

        <XmlAttribute("Extra")> _
        Public Property Extra() As String
            Get
                ' Extra text as stored, Nothing when null.
                Return GetColumnValue(Of String)(Columns.Extra)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Extra, value)
            End Set
        End Property

        <XmlAttribute("PertenceEscola")> _
        Public Property PertenceEscola() As Boolean
            Get
                ' A null PertenceEscola reads as False through CBool(0).
                Return If(GetColumnValue(Of System.Nullable(Of Boolean))(Columns.PertenceEscola), CBool(0))
            End Get
            Set(ByVal value As Boolean)
                SetColumnValue(Columns.PertenceEscola, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property PertenceEscolaHasValue() As Boolean
            Get
                ' Separates a stored False from a null PertenceEscola.
                Return If(GetColumnValue(Of System.Nullable(Of Boolean))(Columns.PertenceEscola) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                If Not value Then
                    SetColumnValue(Columns.PertenceEscola, Nothing)
                ElseIf value And GetColumnValue(Of System.Nullable(Of Boolean))(Columns.PertenceEscola) Is Nothing Then
                    ' Fills only a null PertenceEscola, with False.
                    SetColumnValue(Columns.PertenceEscola, CType(False, Boolean))
                End If
            End Set
        End Property

        <XmlAttribute("PertenceZona")> _
        Public Property PertenceZona() As Boolean
            Get
                ' A null PertenceZona reads as False.
                Return If(GetColumnValue(Of System.Nullable(Of Boolean))(Columns.PertenceZona), CBool(0))
            End Get
            Set(ByVal value As Boolean)
                SetColumnValue(Columns.PertenceZona, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property PertenceZonaHasValue() As Boolean
            Get
                ' Null test for PertenceZona.
                Return If(GetColumnValue(Of System.Nullable(Of Boolean))(Columns.PertenceZona) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                If Not value Then
                    SetColumnValue(Columns.PertenceZona, Nothing)
                ElseIf value And GetColumnValue(Of System.Nullable(Of Boolean))(Columns.PertenceZona) Is Nothing Then
                    ' Fills a null PertenceZona with False and leaves a stored True alone.
                    SetColumnValue(Columns.PertenceZona, CType(False, Boolean))
                End If
            End Set
        End Property

        <XmlAttribute("Destacado")> _
        Public Property Destacado() As Boolean
            Get
                ' A null Destacado reads as False.
                Return If(GetColumnValue(Of System.Nullable(Of Boolean))(Columns.Destacado), CBool(0))
            End Get
            Set(ByVal value As Boolean)
                SetColumnValue(Columns.Destacado, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property DestacadoHasValue() As Boolean
            Get
                ' True when Destacado is stored, either True or False.
                Return If(GetColumnValue(Of System.Nullable(Of Boolean))(Columns.Destacado) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                If Not value Then
                    SetColumnValue(Columns.Destacado, Nothing)
                ElseIf value And GetColumnValue(Of System.Nullable(Of Boolean))(Columns.Destacado) Is Nothing Then
                    ' Fills a null Destacado with False only.
                    SetColumnValue(Columns.Destacado, CType(False, Boolean))
                End If
            End Set
        End Property

        <XmlAttribute("Requisitado")> _
        Public Property Requisitado() As Boolean
            Get
                ' A null Requisitado reads as False.
                Return If(GetColumnValue(Of System.Nullable(Of Boolean))(Columns.Requisitado), CBool(0))
            End Get
            Set(ByVal value As Boolean)
                SetColumnValue(Columns.Requisitado, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property RequisitadoHasValue() As Boolean
            Get
                ' Null test for Requisitado.
                Return If(GetColumnValue(Of System.Nullable(Of Boolean))(Columns.Requisitado) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                If Not value Then
                    SetColumnValue(Columns.Requisitado, Nothing)
                ElseIf value And GetColumnValue(Of System.Nullable(Of Boolean))(Columns.Requisitado) Is Nothing Then
                    ' Fills a null Requisitado with False only.
                    SetColumnValue(Columns.Requisitado, CType(False, Boolean))
                End If
            End Set
        End Property

        <XmlAttribute("OndeEscola")> _
        Public Property OndeEscola() As String
            Get
                ' OndeEscola text as stored, Nothing when null.
                Return GetColumnValue(Of String)(Columns.OndeEscola)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.OndeEscola, value)
            End Set
        End Property

        <XmlAttribute("OndeSituacao")> _
        Public Property OndeSituacao() As String
            Get
                ' OndeSituacao text as stored, Nothing when null.
                Return GetColumnValue(Of String)(Columns.OndeSituacao)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.OndeSituacao, value)
            End Set
        End Property

        <XmlAttribute("DataConcProf")> _
        Public Property DataConcProf() As DateTime
            Get
                ' A null DataConcProf reads as 1 January 1900.
                Return If(GetColumnValue(Of System.Nullable(Of DateTime))(Columns.DataConcProf), New DateTime(1900, 1, 1))
            End Get
            Set(ByVal value As DateTime)
                SetColumnValue(Columns.DataConcProf, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property DataConcProfHasValue() As Boolean
            Get
                ' Null test for DataConcProf.
                Return If(GetColumnValue(Of System.Nullable(Of DateTime))(Columns.DataConcProf) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                If Not value Then
                    SetColumnValue(Columns.DataConcProf, Nothing)
                ElseIf value And GetColumnValue(Of System.Nullable(Of DateTime))(Columns.DataConcProf) Is Nothing Then
                    ' Fills a null DataConcProf with 1 January 1900 and keeps a stored date.
                    SetColumnValue(Columns.DataConcProf, CType(New DateTime(1900, 1, 1), DateTime))
                End If
            End Set
        End Property

        <XmlAttribute("IDEscalaoGrupo")> _
        Public Property IDEscalaoGrupo() As Int32
            Get
                ' A null IDEscalaoGrupo reads as 0.
                Return If(GetColumnValue(Of System.Nullable(Of Int32))(Columns.IDEscalaoGrupo), CInt(0))
            End Get
            Set(ByVal value As Int32)
                SetColumnValue(Columns.IDEscalaoGrupo, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property IDEscalaoGrupoHasValue() As Boolean
            Get
                ' True whenever IDEscalaoGrupo is stored, even as 0.
                Return If(GetColumnValue(Of System.Nullable(Of Int32))(Columns.IDEscalaoGrupo) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                If Not value Then
                    SetColumnValue(Columns.IDEscalaoGrupo, Nothing)
                ElseIf value And GetColumnValue(Of System.Nullable(Of Int32))(Columns.IDEscalaoGrupo) Is Nothing Then
                    ' Integer 0 is stored only over a null IDEscalaoGrupo.
                    SetColumnValue(Columns.IDEscalaoGrupo, CType(0, Int32))
                End If
            End Set
        End Property

        <XmlAttribute("Dr")> _
        Public Property Dr() As String
            Get
                ' Dr text as stored, Nothing when null; it is a separate column from the DataDR
                ' date.
                Return GetColumnValue(Of String)(Columns.Dr)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Dr, value)
            End Set
        End Property

        <XmlAttribute("DataDR")> _
        Public Property DataDR() As DateTime
            Get
                ' A null DataDR reads as 1 January 1900.
                Return If(GetColumnValue(Of System.Nullable(Of DateTime))(Columns.DataDR), New DateTime(1900, 1, 1))
            End Get
            Set(ByVal value As DateTime)
                SetColumnValue(Columns.DataDR, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property DataDRHasValue() As Boolean
            Get
                ' Null test for DataDR.
                Return If(GetColumnValue(Of System.Nullable(Of DateTime))(Columns.DataDR) Is Nothing, False, True)
            End Get
            Set(ByVal value As Boolean)
                If Not value Then
                    SetColumnValue(Columns.DataDR, Nothing)
                ElseIf value And GetColumnValue(Of System.Nullable(Of DateTime))(Columns.DataDR) Is Nothing Then
                    ' Fills a null DataDR with 1 January 1900 and keeps a stored date.
                    SetColumnValue(Columns.DataDR, CType(New DateTime(1900, 1, 1), DateTime))
                End If
            End Set
        End Property

        <XmlAttribute("ClassifDR")> _
        Public Property ClassifDR() As String
            Get
                ' ClassifDR text as stored, Nothing when null.
                Return GetColumnValue(Of String)(Columns.ClassifDR)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.ClassifDR, value)
            End Set
        End Property

        <XmlAttribute("ProcessoTransferido")> _
        Public Property ProcessoTransferido() As String
            Get
                ' ProcessoTransferido text as stored, Nothing when null.
                Return GetColumnValue(Of String)(Columns.ProcessoTransferido)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.ProcessoTransferido, value)
            End Set
        End Property

        <XmlAttribute("ExoneracaoDR")> _
        Public Property ExoneracaoDR() As String
            Get
                ' ExoneracaoDR text as stored, Nothing when null.
                Return GetColumnValue(Of String)(Columns.ExoneracaoDR)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.ExoneracaoDR, value)
            End Set
        End Property

        <XmlAttribute("Exoneracao")> _
        Public Property Exoneracao() As DateTime
            Get
                ' A null Exoneracao and a stored 1 January 1900 both read as that date through
                ' this getter.
                Return If(GetColumnValue(Of System.Nullable(Of DateTime))(Columns.Exoneracao), New DateTime(1900, 1, 1))
            End Get
            Set(ByVal value As DateTime)
                ' Any assignment stores a non-null date.
                SetColumnValue(Columns.Exoneracao, value)
            End Set
        End Property

    End Class
End Namespace
