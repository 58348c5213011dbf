Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the PessoalDescendentes table.
	''' </summary>
	<Serializable()> _
	Public Partial Class PessoalDescendente
		Inherits ActiveRecord(Of PessoalDescendente)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a new, unsaved descendant record. The schema comes first, then defaults, then
		''' MarkNew, so that the next save inserts the row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False, the record is marked new with no defaults applied. With
		''' True, ForceDefaults runs in place of SetDefaults.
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
		''' Loads the row whose PK_PessoalDescendentes matches keyID, after the schema is ready and
		''' defaults have been set.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one column instead of the key. Pass a name from the Columns structure, such as
		''' Columns.Fk_Pessoal, because the database names differ in case from the property names.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the table definition on first access when no record has been created yet.
		''' CreateQuery and the typed column properties rely on this.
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
		''' Builds the nine-column PessoalDescendentes definition once. Add order fixes the indices
		''' read by the typed column properties, from FK_Pessoal at 0 to Sexo at 8. Sexo is added
		''' after the key and the CreatedBy/CreatedOn columns, so a new column inserted before it
		''' would shift SexoColumn and every index after the insertion point.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' Uses the same "SubSonicProviderPessoal" provider as the PessoalCargos table.
				Dim schema As New TableSchema.Table("PessoalDescendentes", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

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

				Dim colvarNomeDescendente As New TableSchema.TableColumn(schema)
				colvarNomeDescendente.ColumnName = "NomeDescendente"
				colvarNomeDescendente.DataType = DbType.String
				colvarNomeDescendente.MaxLength = 0
				colvarNomeDescendente.AutoIncrement = False
				colvarNomeDescendente.IsNullable = True
				colvarNomeDescendente.IsPrimaryKey = False
				colvarNomeDescendente.IsForeignKey = False
				colvarNomeDescendente.IsReadOnly = False
				schema.Columns.Add(colvarNomeDescendente)

				Dim colvarDataNascimento As New TableSchema.TableColumn(schema)
				colvarDataNascimento.ColumnName = "DataNascimento"
				colvarDataNascimento.DataType = DbType.DateTime
				colvarDataNascimento.MaxLength = 0
				colvarDataNascimento.AutoIncrement = False
				colvarDataNascimento.IsNullable = True
				colvarDataNascimento.IsPrimaryKey = False
				colvarDataNascimento.IsForeignKey = False
				colvarDataNascimento.IsReadOnly = False
				schema.Columns.Add(colvarDataNascimento)

				' AbonoFamilia and Deficiente are nullable Boolean columns, so each one can hold
				' True, False or NULL.
				Dim colvarAbonoFamilia As New TableSchema.TableColumn(schema)
				colvarAbonoFamilia.ColumnName = "AbonoFamilia"
				colvarAbonoFamilia.DataType = DbType.Boolean
				colvarAbonoFamilia.MaxLength = 0
				colvarAbonoFamilia.AutoIncrement = False
				colvarAbonoFamilia.IsNullable = True
				colvarAbonoFamilia.IsPrimaryKey = False
				colvarAbonoFamilia.IsForeignKey = False
				colvarAbonoFamilia.IsReadOnly = False
				schema.Columns.Add(colvarAbonoFamilia)

				Dim colvarDeficiente As New TableSchema.TableColumn(schema)
				colvarDeficiente.ColumnName = "Deficiente"
				colvarDeficiente.DataType = DbType.Boolean
				colvarDeficiente.MaxLength = 0
				colvarDeficiente.AutoIncrement = False
				colvarDeficiente.IsNullable = True
				colvarDeficiente.IsPrimaryKey = False
				colvarDeficiente.IsForeignKey = False
				colvarDeficiente.IsReadOnly = False
				schema.Columns.Add(colvarDeficiente)

				' The only non-nullable column. It is an auto-increment key, so the database fills
				' it on insert, and it sits at index 5.
				Dim colvarPk_PessoalDescendentes As New TableSchema.TableColumn(schema)
				colvarPk_PessoalDescendentes.ColumnName = "PK_PessoalDescendentes"
				colvarPk_PessoalDescendentes.DataType = DbType.Int32
				colvarPk_PessoalDescendentes.MaxLength = 0
				colvarPk_PessoalDescendentes.AutoIncrement = True
				colvarPk_PessoalDescendentes.IsNullable = False
				colvarPk_PessoalDescendentes.IsPrimaryKey = True
				colvarPk_PessoalDescendentes.IsForeignKey = False
				colvarPk_PessoalDescendentes.IsReadOnly = False
				schema.Columns.Add(colvarPk_PessoalDescendentes)

				Dim colvarCreatedBy As New TableSchema.TableColumn(schema)
				colvarCreatedBy.ColumnName = "CreatedBy"
				colvarCreatedBy.DataType = DbType.String
				colvarCreatedBy.MaxLength = 0
				colvarCreatedBy.AutoIncrement = False
				colvarCreatedBy.IsNullable = True
				colvarCreatedBy.IsPrimaryKey = False
				colvarCreatedBy.IsForeignKey = False
				colvarCreatedBy.IsReadOnly = False
				schema.Columns.Add(colvarCreatedBy)

				Dim colvarCreatedOn As New TableSchema.TableColumn(schema)
				colvarCreatedOn.ColumnName = "CreatedOn"
				colvarCreatedOn.DataType = DbType.DateTime
				colvarCreatedOn.MaxLength = 0
				colvarCreatedOn.AutoIncrement = False
				colvarCreatedOn.IsNullable = True
				colvarCreatedOn.IsPrimaryKey = False
				colvarCreatedOn.IsForeignKey = False
				colvarCreatedOn.IsReadOnly = False
				schema.Columns.Add(colvarCreatedOn)

				Dim colvarSexo As New TableSchema.TableColumn(schema)
				colvarSexo.ColumnName = "Sexo"
				colvarSexo.DataType = DbType.String
				colvarSexo.MaxLength = 0
				colvarSexo.AutoIncrement = False
				colvarSexo.IsNullable = True
				colvarSexo.IsPrimaryKey = False
				colvarSexo.IsForeignKey = False
				colvarSexo.IsReadOnly = False
				schema.Columns.Add(colvarSexo)

				' The finished definition is stored on the class and registered with the provider
				' under "PessoalDescendentes".
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("PessoalDescendentes", schema)
			End If
		End Sub

		''' <summary>
		''' Starts a query on PessoalDescendentes. Using Schema forces the definition to be built if
		''' needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Fk_Pessoal")> _
		Public Property Fk_Pessoal() As Integer
			Get
				' NULL reads as 0, so a missing link and a stored 0 look the same; check
				' Fk_PessoalHasValue when the difference matters.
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
		''' Hidden from XML. Setting False stores NULL. Setting True stores 0 only when the column
		''' is NULL and otherwise keeps the current value.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_PessoalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If Not value Then
					SetColumnValue(Columns.Fk_Pessoal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Pessoal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String column. No placeholder is applied for NULL, and there is no HasValue property.
		''' </summary>
		<XmlAttribute("NomeDescendente")> _
		Public Property NomeDescendente() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeDescendente)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeDescendente, value)
			End Set
		End Property

		''' <summary>
		''' A NULL birth date reads as New DateTime(1900, 1, 1). A real date on that day is
		''' indistinguishable from NULL without DataNascimentoHasValue.
		''' </summary>
		<XmlAttribute("DataNascimento")> _
		Public Property DataNascimento() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNascimento)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataNascimento, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL column stores the 1900 placeholder as a real value. An existing
		''' date is never overwritten by this setter.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataNascimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNascimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNascimento)
				If Not value Then
					SetColumnValue(Columns.DataNascimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataNascimento, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as False, so a NULL and a stored False look the same through this property;
		''' AbonoFamiliaHasValue distinguishes them.
		''' </summary>
		<XmlAttribute("AbonoFamilia")> _
		Public Property AbonoFamilia() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AbonoFamilia)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.AbonoFamilia, value)
			End Set
		End Property

		''' <summary>
		''' Setting False stores NULL. Setting True on a NULL stores False. Setting True on a stored
		''' True keeps True.
		''' </summary>
		<XmlIgnore()> _
		Public Property AbonoFamiliaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.AbonoFamilia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AbonoFamilia)
				If Not value Then
					SetColumnValue(Columns.AbonoFamilia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AbonoFamilia, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Same three-state handling as AbonoFamilia: NULL reads as False.
		''' </summary>
		<XmlAttribute("Deficiente")> _
		Public Property Deficiente() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Deficiente)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Deficiente, value)
			End Set
		End Property

		''' <summary>
		''' Setting True fills a NULL with False and keeps any stored Boolean. Setting False clears
		''' the column to NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property DeficienteHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Deficiente) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Deficiente)
				If Not value Then
					SetColumnValue(Columns.Deficiente, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Deficiente, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Plain Integer read with no NULL handling, because the schema declares the key
		''' non-nullable.
		''' </summary>
		<XmlAttribute("Pk_PessoalDescendentes")> _
		Public Property Pk_PessoalDescendentes() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_PessoalDescendentes)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_PessoalDescendentes, value)
			End Set
		End Property

		''' <summary>
		''' Returned without substitution; NULL handling is left to the caller.
		''' </summary>
		<XmlAttribute("CreatedBy")> _
		Public Property CreatedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.CreatedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CreatedBy, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as the same 1900 placeholder used by DataNascimento.
		''' </summary>
		<XmlAttribute("CreatedOn")> _
		Public Property CreatedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.CreatedOn, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CreatedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If Not value Then
					SetColumnValue(Columns.CreatedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' String column added last in the schema. No placeholder is applied for NULL.
		''' </summary>
		<XmlAttribute("Sexo")> _
		Public Property Sexo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sexo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sexo, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 assumes FK_Pessoal stays the first column added.
		''' </summary>
		Public Shared ReadOnly Property Fk_PessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property NomeDescendenteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DataNascimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property AbonoFamiliaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DeficienteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Index 5 assumes the key remains the sixth column added.
		''' </summary>
		Public Shared ReadOnly Property Pk_PessoalDescendentesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		''' <summary>
		''' Index 8 is the last of the nine columns, and it depends on Sexo being added after
		''' CreatedOn.
		''' </summary>
		Public Shared ReadOnly Property SexoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names used by the properties. Each string must match the
		''' ColumnName given in GetTableSchema; for example, Pk_PessoalDescendentes maps to
		''' "PK_PessoalDescendentes".
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Fk_Pessoal As String = "FK_Pessoal"
			Public Shared NomeDescendente As String = "NomeDescendente"
			Public Shared DataNascimento As String = "DataNascimento"
			Public Shared AbonoFamilia As String = "AbonoFamilia"
			Public Shared Deficiente As String = "Deficiente"
			Public Shared Pk_PessoalDescendentes As String = "PK_PessoalDescendentes"
			Public Shared CreatedBy As String = "CreatedBy"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared Sexo As String = "Sexo"
		End Structure
#End Region
	End Class
End Namespace
