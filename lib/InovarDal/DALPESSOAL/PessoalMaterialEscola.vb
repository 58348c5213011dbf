Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the PessoalMaterialEscolas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class PessoalMaterialEscola
		Inherits ActiveRecord(Of PessoalMaterialEscola)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved PessoalMaterialEscolas record. It ensures the schema, applies the
		''' base defaults, then calls MarkNew so that a save inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults True, ForceDefaults applies the database defaults. With False,
		''' no defaults are applied, unlike the parameterless constructor, which always calls
		''' SetDefaults.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared by the constructors that apply base defaults, so SetDefaults is called from one
		''' place.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads by PK_PessoalMaterialEscola through LoadByKey. MarkNew is not called, so the
		''' instance represents the loaded row.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads through LoadByParam by a column name and value. Pass a Columns field, for example
		''' Columns.TipoRegisto with 2, so the name matches the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first, so the shared schema exists before any column is
		''' touched.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema when BaseSchema is still Nothing, which lets CreateQuery and the typed
		''' columns run before any instance is created.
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
		''' The body runs once, while IsSchemaInitialized is false. Columns are added in this order:
		''' FK_Pessoal 0, TipoRegisto 1, DeletedOn 2, AnoLetivoCivil 3, DiaRecebeuMaterial 4,
		''' DiaDevolveuMaterial 5, BeneficiaMaterial 6, DeletedBy 7, PK_PessoalMaterialEscola 8. The
		''' typed column properties hard-code these indexes.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' Bound to the provider SubSonicProviderPessoal in schema dbo, the same provider
				' the PessoalHabilitaco class uses.
				Dim schema As New TableSchema.Table("PessoalMaterialEscolas", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' FK_Pessoal is nullable and is not flagged as a foreign key in this schema.
				Dim colvarFk_Pessoal As New TableSchema.TableColumn(schema)
				colvarFk_Pessoal.ColumnName = "FK_Pessoal"
				colvarFk_Pessoal.DataType = DbType.Int32
				colvarFk_Pessoal.MaxLength = 0
				colvarFk_Pessoal.AutoIncrement = False
				colvarFk_Pessoal.IsNullable = True
				colvarFk_Pessoal.IsPrimaryKey = False
				colvarFk_Pessoal.IsForeignKey = False
				colvarFk_Pessoal.IsReadOnly = False
				schema.Columns.Add(colvarFk_Pessoal)

				Dim colvarTipoRegisto As New TableSchema.TableColumn(schema)
				colvarTipoRegisto.ColumnName = "TipoRegisto"
				colvarTipoRegisto.DataType = DbType.Int32
				colvarTipoRegisto.MaxLength = 0
				colvarTipoRegisto.AutoIncrement = False
				colvarTipoRegisto.IsNullable = True
				colvarTipoRegisto.IsPrimaryKey = False
				colvarTipoRegisto.IsForeignKey = False
				colvarTipoRegisto.IsReadOnly = False
				schema.Columns.Add(colvarTipoRegisto)

				' DeletedOn and DeletedBy are ordinary nullable columns here; no member of this
				' class reads them to filter or hide rows.
				Dim colvarDeletedOn As New TableSchema.TableColumn(schema)
				colvarDeletedOn.ColumnName = "DeletedOn"
				colvarDeletedOn.DataType = DbType.DateTime
				colvarDeletedOn.MaxLength = 0
				colvarDeletedOn.AutoIncrement = False
				colvarDeletedOn.IsNullable = True
				colvarDeletedOn.IsPrimaryKey = False
				colvarDeletedOn.IsForeignKey = False
				colvarDeletedOn.IsReadOnly = False
				schema.Columns.Add(colvarDeletedOn)

				' AnoLetivoCivil is a string column, so whatever year format it holds stays as
				' text and is never parsed by this class.
				Dim colvarAnoLetivoCivil As New TableSchema.TableColumn(schema)
				colvarAnoLetivoCivil.ColumnName = "AnoLetivoCivil"
				colvarAnoLetivoCivil.DataType = DbType.String
				colvarAnoLetivoCivil.MaxLength = 0
				colvarAnoLetivoCivil.AutoIncrement = False
				colvarAnoLetivoCivil.IsNullable = True
				colvarAnoLetivoCivil.IsPrimaryKey = False
				colvarAnoLetivoCivil.IsForeignKey = False
				colvarAnoLetivoCivil.IsReadOnly = False
				schema.Columns.Add(colvarAnoLetivoCivil)

				' The two material dates are nullable DateTime columns, and their properties map a
				' null to 1 January 1900.
				Dim colvarDiaRecebeuMaterial As New TableSchema.TableColumn(schema)
				colvarDiaRecebeuMaterial.ColumnName = "DiaRecebeuMaterial"
				colvarDiaRecebeuMaterial.DataType = DbType.DateTime
				colvarDiaRecebeuMaterial.MaxLength = 0
				colvarDiaRecebeuMaterial.AutoIncrement = False
				colvarDiaRecebeuMaterial.IsNullable = True
				colvarDiaRecebeuMaterial.IsPrimaryKey = False
				colvarDiaRecebeuMaterial.IsForeignKey = False
				colvarDiaRecebeuMaterial.IsReadOnly = False
				schema.Columns.Add(colvarDiaRecebeuMaterial)

				Dim colvarDiaDevolveuMaterial As New TableSchema.TableColumn(schema)
				colvarDiaDevolveuMaterial.ColumnName = "DiaDevolveuMaterial"
				colvarDiaDevolveuMaterial.DataType = DbType.DateTime
				colvarDiaDevolveuMaterial.MaxLength = 0
				colvarDiaDevolveuMaterial.AutoIncrement = False
				colvarDiaDevolveuMaterial.IsNullable = True
				colvarDiaDevolveuMaterial.IsPrimaryKey = False
				colvarDiaDevolveuMaterial.IsForeignKey = False
				colvarDiaDevolveuMaterial.IsReadOnly = False
				schema.Columns.Add(colvarDiaDevolveuMaterial)

				Dim colvarBeneficiaMaterial As New TableSchema.TableColumn(schema)
				colvarBeneficiaMaterial.ColumnName = "BeneficiaMaterial"
				colvarBeneficiaMaterial.DataType = DbType.Boolean
				colvarBeneficiaMaterial.MaxLength = 0
				colvarBeneficiaMaterial.AutoIncrement = False
				colvarBeneficiaMaterial.IsNullable = True
				colvarBeneficiaMaterial.IsPrimaryKey = False
				colvarBeneficiaMaterial.IsForeignKey = False
				colvarBeneficiaMaterial.IsReadOnly = False
				schema.Columns.Add(colvarBeneficiaMaterial)

				Dim colvarDeletedBy As New TableSchema.TableColumn(schema)
				colvarDeletedBy.ColumnName = "DeletedBy"
				colvarDeletedBy.DataType = DbType.String
				colvarDeletedBy.MaxLength = 0
				colvarDeletedBy.AutoIncrement = False
				colvarDeletedBy.IsNullable = True
				colvarDeletedBy.IsPrimaryKey = False
				colvarDeletedBy.IsForeignKey = False
				colvarDeletedBy.IsReadOnly = False
				schema.Columns.Add(colvarDeletedBy)

				' The primary key is added last, at index 8. It auto-increments and cannot be
				' null, so on insert its value comes from the database.
				Dim colvarPk_PessoalMaterialEscola As New TableSchema.TableColumn(schema)
				colvarPk_PessoalMaterialEscola.ColumnName = "PK_PessoalMaterialEscola"
				colvarPk_PessoalMaterialEscola.DataType = DbType.Int32
				colvarPk_PessoalMaterialEscola.MaxLength = 0
				colvarPk_PessoalMaterialEscola.AutoIncrement = True
				colvarPk_PessoalMaterialEscola.IsNullable = False
				colvarPk_PessoalMaterialEscola.IsPrimaryKey = True
				colvarPk_PessoalMaterialEscola.IsForeignKey = False
				colvarPk_PessoalMaterialEscola.IsReadOnly = False
				schema.Columns.Add(colvarPk_PessoalMaterialEscola)

				' Assigned only once all nine columns are in place. The provider registration that
				' follows makes the schema findable by the name PessoalMaterialEscolas.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("PessoalMaterialEscolas", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through the Schema property rather than BaseSchema, so the schema is built first if
		''' needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' A null reads as 0; Fk_PessoalHasValue tells a null apart from a stored 0. XmlSerializer
		''' writes the getter's value, so a null column appears as 0 in XML.
		''' </summary>
		<XmlAttribute("Fk_Pessoal")> _
		Public Property Fk_Pessoal() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Pessoal, value)
			End Set
		End Property

		''' <summary>
		''' Setting False stores null. Setting True stores 0 only when the column is null and
		''' otherwise keeps the existing value, so 5 stays 5.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_PessoalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Read before branching so the True case can tell a null column from one already
				' holding a value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If Not value Then
					SetColumnValue(Columns.Fk_Pessoal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Pessoal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' TipoRegisto uses the same null-to-0 rule, paired with TipoRegistoHasValue.
		''' </summary>
		<XmlAttribute("TipoRegisto")> _
		Public Property TipoRegisto() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoRegisto)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.TipoRegisto, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TipoRegistoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.TipoRegisto) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoRegisto)
				If Not value Then
					SetColumnValue(Columns.TipoRegisto, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TipoRegisto, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null DeletedOn reads as 1 January 1900 rather than failing. DeletedOnHasValue is the
		''' dependable test of whether the column holds a value.
		''' </summary>
		<XmlAttribute("DeletedOn")> _
		Public Property DeletedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DeletedOn, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null DeletedOn stores the 1900 placeholder, which makes the column
		''' non-null with the same value the getter already showed.
		''' </summary>
		<XmlIgnore()> _
		Public Property DeletedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If Not value Then
					SetColumnValue(Columns.DeletedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DeletedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' String columns have no HasValue companion, so a null AnoLetivoCivil comes back as
		''' Nothing.
		''' </summary>
		<XmlAttribute("AnoLetivoCivil")> _
		Public Property AnoLetivoCivil() As String
			Get
				Return GetColumnValue(Of String)(Columns.AnoLetivoCivil)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AnoLetivoCivil, value)
			End Set
		End Property

		''' <summary>
		''' A null DiaRecebeuMaterial reads as 1 January 1900; DiaRecebeuMaterialHasValue separates
		''' that from a real stored value.
		''' </summary>
		<XmlAttribute("DiaRecebeuMaterial")> _
		Public Property DiaRecebeuMaterial() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DiaRecebeuMaterial)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DiaRecebeuMaterial, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DiaRecebeuMaterialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DiaRecebeuMaterial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DiaRecebeuMaterial)
				If Not value Then
					SetColumnValue(Columns.DiaRecebeuMaterial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DiaRecebeuMaterial, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' The same rule applies to DiaDevolveuMaterial. Comparing the two material dates without
		''' checking both HasValue flags would treat missing dates as 1900.
		''' </summary>
		<XmlAttribute("DiaDevolveuMaterial")> _
		Public Property DiaDevolveuMaterial() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DiaDevolveuMaterial)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DiaDevolveuMaterial, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DiaDevolveuMaterialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DiaDevolveuMaterial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DiaDevolveuMaterial)
				If Not value Then
					SetColumnValue(Columns.DiaDevolveuMaterial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DiaDevolveuMaterial, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' A null reads as False. BeneficiaMaterialHasValue distinguishes null from a stored False,
		''' and setting it to True on a null column stores False.
		''' </summary>
		<XmlAttribute("BeneficiaMaterial")> _
		Public Property BeneficiaMaterial() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.BeneficiaMaterial)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.BeneficiaMaterial, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property BeneficiaMaterialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.BeneficiaMaterial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.BeneficiaMaterial)
				If Not value Then
					SetColumnValue(Columns.BeneficiaMaterial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.BeneficiaMaterial, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Returns the stored text, or Nothing when DeletedBy is null.
		''' </summary>
		<XmlAttribute("DeletedBy")> _
		Public Property DeletedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.DeletedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DeletedBy, value)
			End Set
		End Property

		''' <summary>
		''' Reads a plain Integer with no Nullable wrapper and has no HasValue pair, which matches
		''' the non-nullable key column.
		''' </summary>
		<XmlAttribute("Pk_PessoalMaterialEscola")> _
		Public Property Pk_PessoalMaterialEscola() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_PessoalMaterialEscola)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_PessoalMaterialEscola, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' These positions must follow the Add order in GetTableSchema. Reordering the columns
		''' there silently changes what each of these properties returns.
		''' </summary>
		Public Shared ReadOnly Property Fk_PessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property TipoRegistoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLetivoCivilColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DiaRecebeuMaterialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property DiaDevolveuMaterialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property BeneficiaMaterialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_PessoalMaterialEscolaColumn() As TableSchema.TableColumn
			Get
				' The key sits at index 8, the last column, whereas PessoalHabilitaco places its
				' key at index 4.
				Return Schema.Columns(8)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names that the properties and the LoadByParam constructor use
		''' as keys. Each must equal the ColumnName given in GetTableSchema, including the capital
		''' FK_ and PK_ prefixes.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must have at least one instance member variable, and all
			''' the names here are Shared, so x is that member.
			''' </summary>
			Dim x As Integer
			Public Shared Fk_Pessoal As String = "FK_Pessoal"
			Public Shared TipoRegisto As String = "TipoRegisto"
			Public Shared DeletedOn As String = "DeletedOn"
			Public Shared AnoLetivoCivil As String = "AnoLetivoCivil"
			Public Shared DiaRecebeuMaterial As String = "DiaRecebeuMaterial"
			Public Shared DiaDevolveuMaterial As String = "DiaDevolveuMaterial"
			Public Shared BeneficiaMaterial As String = "BeneficiaMaterial"
			Public Shared DeletedBy As String = "DeletedBy"
			Public Shared Pk_PessoalMaterialEscola As String = "PK_PessoalMaterialEscola"
		End Structure
#End Region
	End Class
End Namespace
