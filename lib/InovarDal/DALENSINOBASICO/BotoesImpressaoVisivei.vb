Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_BotoesImpressaoVisiveis table.
	''' </summary>
	<Serializable()> _
	Public Partial Class BotoesImpressaoVisivei
		Inherits ActiveRecord(Of BotoesImpressaoVisivei)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record: schema first, then defaults, then MarkNew so the first save is
		''' an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips InitSetDefaults entirely. Column defaults are taken from the database only when
		''' useDatabaseDefaults is True, otherwise the record starts with none.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Fetches the row with this primary key. Unlike the constructors for new records, it does
		''' not call MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Fetches the row whose named column equals columnValue. Use a name from Columns.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called by each constructor before any column access, so defaults and loads see a
		''' complete schema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Falls back to building the schema when BaseSchema is still Nothing, which happens if a
		''' shared member is used before any constructor.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Defines seven columns once per type, behind the IsSchemaInitialized check, then
		''' registers the result with the provider. The typed column properties address them by
		''' position 0 to 6 in the order added, so any reordering or insertion here must be mirrored
		''' there.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_BotoesImpressaoVisiveis", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_BotoesImpressaoVisiveis As New TableSchema.TableColumn(schema)
				colvarPk_BotoesImpressaoVisiveis.ColumnName = "PK_BotoesImpressaoVisiveis"
				colvarPk_BotoesImpressaoVisiveis.DataType = DbType.Int32
				colvarPk_BotoesImpressaoVisiveis.MaxLength = 0
				' The key is generated by the database when the row is inserted.
				colvarPk_BotoesImpressaoVisiveis.AutoIncrement = True
				colvarPk_BotoesImpressaoVisiveis.IsNullable = False
				colvarPk_BotoesImpressaoVisiveis.IsPrimaryKey = True
				colvarPk_BotoesImpressaoVisiveis.IsForeignKey = False
				colvarPk_BotoesImpressaoVisiveis.IsReadOnly = False
				schema.Columns.Add(colvarPk_BotoesImpressaoVisiveis)

				Dim colvarCertificacao As New TableSchema.TableColumn(schema)
				colvarCertificacao.ColumnName = "Certificacao"
				colvarCertificacao.DataType = DbType.String
				colvarCertificacao.MaxLength = 0
				colvarCertificacao.AutoIncrement = False
				colvarCertificacao.IsNullable = True
				colvarCertificacao.IsPrimaryKey = False
				colvarCertificacao.IsForeignKey = False
				colvarCertificacao.IsReadOnly = False
				schema.Columns.Add(colvarCertificacao)

				Dim colvarCod_Controlo As New TableSchema.TableColumn(schema)
				colvarCod_Controlo.ColumnName = "Cod_Controlo"
				colvarCod_Controlo.DataType = DbType.String
				colvarCod_Controlo.MaxLength = 0
				colvarCod_Controlo.AutoIncrement = False
				colvarCod_Controlo.IsNullable = True
				colvarCod_Controlo.IsPrimaryKey = False
				colvarCod_Controlo.IsForeignKey = False
				colvarCod_Controlo.IsReadOnly = False
				schema.Columns.Add(colvarCod_Controlo)

				Dim colvarModifiedBy As New TableSchema.TableColumn(schema)
				colvarModifiedBy.ColumnName = "ModifiedBy"
				colvarModifiedBy.DataType = DbType.String
				colvarModifiedBy.MaxLength = 0
				colvarModifiedBy.AutoIncrement = False
				colvarModifiedBy.IsNullable = True
				colvarModifiedBy.IsPrimaryKey = False
				colvarModifiedBy.IsForeignKey = False
				colvarModifiedBy.IsReadOnly = False
				schema.Columns.Add(colvarModifiedBy)

				Dim colvarModifiedOn As New TableSchema.TableColumn(schema)
				colvarModifiedOn.ColumnName = "ModifiedOn"
				' ModifiedOn is a nullable date. Its property below maps null to a fixed
				' placeholder date.
				colvarModifiedOn.DataType = DbType.DateTime
				colvarModifiedOn.MaxLength = 0
				colvarModifiedOn.AutoIncrement = False
				colvarModifiedOn.IsNullable = True
				colvarModifiedOn.IsPrimaryKey = False
				colvarModifiedOn.IsForeignKey = False
				colvarModifiedOn.IsReadOnly = False
				schema.Columns.Add(colvarModifiedOn)

				Dim colvarReportButton As New TableSchema.TableColumn(schema)
				colvarReportButton.ColumnName = "ReportButton"
				colvarReportButton.DataType = DbType.String
				colvarReportButton.MaxLength = 0
				colvarReportButton.AutoIncrement = False
				colvarReportButton.IsNullable = True
				colvarReportButton.IsPrimaryKey = False
				colvarReportButton.IsForeignKey = False
				colvarReportButton.IsReadOnly = False
				schema.Columns.Add(colvarReportButton)

				Dim colvarVisivel As New TableSchema.TableColumn(schema)
				colvarVisivel.ColumnName = "Visivel"
				' Visivel is a nullable boolean, so the column can hold three states while its
				' property exposes only two.
				colvarVisivel.DataType = DbType.Boolean
				colvarVisivel.MaxLength = 0
				colvarVisivel.AutoIncrement = False
				colvarVisivel.IsNullable = True
				colvarVisivel.IsPrimaryKey = False
				colvarVisivel.IsForeignKey = False
				colvarVisivel.IsReadOnly = False
				schema.Columns.Add(colvarVisivel)

				BaseSchema = schema
				' Registers the finished schema under the table name so the provider can resolve
				' it for queries on this table.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_BotoesImpressaoVisiveis", schema)
			End If
		End Sub

		''' <summary>
		''' Uses Schema so a query can be created before any instance has initialized the table
		''' description.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_BotoesImpressaoVisiveis")> _
		Public Property Pk_BotoesImpressaoVisiveis() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_BotoesImpressaoVisiveis)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_BotoesImpressaoVisiveis, value)
			End Set
		End Property

		<XmlAttribute("Certificacao")> _
		Public Property Certificacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Certificacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Certificacao, value)
			End Set
		End Property

		<XmlAttribute("Cod_Controlo")> _
		Public Property Cod_Controlo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Cod_Controlo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Cod_Controlo, value)
			End Set
		End Property

		<XmlAttribute("ModifiedBy")> _
		Public Property ModifiedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.ModifiedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ModifiedBy, value)
			End Set
		End Property

		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
				' A null ModifiedOn is reported as 1 January 1900. Callers must read
				' ModifiedOnHasValue to know whether the date is real.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.ModifiedOn, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML, so a null ModifiedOn is written out as 1900-01-01 and, once
		''' deserialized through the setter, is stored as that actual date.
		''' </summary>
		<XmlIgnore()> _
		Public Property ModifiedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				' False sets the column to null. True on a null column stores 1900-01-01. True
				' when a date is present leaves it unchanged.
				If Not value Then
					SetColumnValue(Columns.ModifiedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("ReportButton")> _
		Public Property ReportButton() As String
			Get
				Return GetColumnValue(Of String)(Columns.ReportButton)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ReportButton, value)
			End Set
		End Property

		<XmlAttribute("Visivel")> _
		Public Property Visivel() As Boolean
			Get
				' Null reads as False, so a row never given a value looks the same as one
				' explicitly set to False. Use VisivelHasValue to separate them.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Visivel)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Visivel, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore hides this flag from serialization. A null Visivel is therefore written as
		''' False and reads back as an explicit False.
		''' </summary>
		<XmlIgnore()> _
		Public Property VisivelHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Visivel) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Visivel)
				' False clears the column to null. True on a null column stores False. True when a
				' value exists keeps it.
				If Not value Then
					SetColumnValue(Columns.Visivel, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Visivel, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' The seven accessors below read fixed positions 0 to 6, matching the add order in
		''' GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_BotoesImpressaoVisiveisColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CertificacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Cod_ControloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property ReportButtonColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Index 6 is the last column added, Visivel. A new column appended in GetTableSchema would
		''' need index 7.
		''' </summary>
		Public Shared ReadOnly Property VisivelColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must contain at least one instance member, so this
			''' otherwise unused field lets Columns compile as a structure.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' These strings are the keys the properties pass to GetColumnValue and SetColumnValue.
			''' They must equal the ColumnName values in GetTableSchema, and since they are shared
			''' fields rather than constants, a reassignment at run time affects every record of
			''' this type.
			''' </summary>
			Public Shared Pk_BotoesImpressaoVisiveis As String = "PK_BotoesImpressaoVisiveis"
			Public Shared Certificacao As String = "Certificacao"
			Public Shared Cod_Controlo As String = "Cod_Controlo"
			Public Shared ModifiedBy As String = "ModifiedBy"
			Public Shared ModifiedOn As String = "ModifiedOn"
			Public Shared ReportButton As String = "ReportButton"
			Public Shared Visivel As String = "Visivel"
		End Structure
#End Region
	End Class
End Namespace
