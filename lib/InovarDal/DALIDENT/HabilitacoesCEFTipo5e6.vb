Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_HabilitacoesCEFTipo5e6 table.
	''' </summary>
	<Serializable()> _
	Public Partial Class HabilitacoesCEFTipo5e6
		Inherits ActiveRecord(Of HabilitacoesCEFTipo5e6)

#Region ".ctors and Default Settings"
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls InitSetDefaults. With True it
		''' calls ForceDefaults instead, and with False no defaults are applied at all before
		''' MarkNew flags the instance.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Gives the constructors one place to apply SetDefaults, so a change to default handling
		''' only has to be made here.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its key value. Unlike the first two constructors it does not
		''' call MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column. columnName should be the database spelling held in
		''' Columns, such as "FK_Aluno", not the property name "Fk_Aluno".
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first, so the table definition exists before defaults are
		''' applied or a row is loaded.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily when BaseSchema is still Nothing. Shared members such as
		''' CreateQuery and the typed column properties therefore work even before any instance has
		''' been constructed.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' The guard makes the build run only once. Later calls, including the one made by
			' every constructor, skip straight past it.
			If Not IsSchemaInitialized Then
				' The table is bound to the provider named "SubSonicProviderIdentificacao", and
				' the registration at the end uses the same name; the two must change together.
				Dim schema As New TableSchema.Table("D_HabilitacoesCEFTipo5e6", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in a fixed order, and that order is the index the typed column
				' properties use: PK_HabilitacoesCEFTipo5e6 is 0, DataConclusao 1, DataDiploma 2,
				' FK_Aluno 3 and FK_NivelEnsino 4. Inserting or reordering a column here shifts
				' those indices.
				Dim colvarPk_HabilitacoesCEFTipo5e6 As New TableSchema.TableColumn(schema)
				colvarPk_HabilitacoesCEFTipo5e6.ColumnName = "PK_HabilitacoesCEFTipo5e6"
				colvarPk_HabilitacoesCEFTipo5e6.DataType = DbType.Int32
				colvarPk_HabilitacoesCEFTipo5e6.MaxLength = 0
				' This is the only column marked as primary key, auto-increment and non-nullable.
				' Every other column in this table accepts null.
				colvarPk_HabilitacoesCEFTipo5e6.AutoIncrement = True
				colvarPk_HabilitacoesCEFTipo5e6.IsNullable = False
				colvarPk_HabilitacoesCEFTipo5e6.IsPrimaryKey = True
				colvarPk_HabilitacoesCEFTipo5e6.IsForeignKey = False
				colvarPk_HabilitacoesCEFTipo5e6.IsReadOnly = False
				schema.Columns.Add(colvarPk_HabilitacoesCEFTipo5e6)

				Dim colvarDataConclusao As New TableSchema.TableColumn(schema)
				colvarDataConclusao.ColumnName = "DataConclusao"
				colvarDataConclusao.DataType = DbType.DateTime
				colvarDataConclusao.MaxLength = 0
				colvarDataConclusao.AutoIncrement = False
				colvarDataConclusao.IsNullable = True
				colvarDataConclusao.IsPrimaryKey = False
				colvarDataConclusao.IsForeignKey = False
				colvarDataConclusao.IsReadOnly = False
				schema.Columns.Add(colvarDataConclusao)

				Dim colvarDataDiploma As New TableSchema.TableColumn(schema)
				colvarDataDiploma.ColumnName = "DataDiploma"
				colvarDataDiploma.DataType = DbType.DateTime
				colvarDataDiploma.MaxLength = 0
				colvarDataDiploma.AutoIncrement = False
				colvarDataDiploma.IsNullable = True
				colvarDataDiploma.IsPrimaryKey = False
				colvarDataDiploma.IsForeignKey = False
				colvarDataDiploma.IsReadOnly = False
				schema.Columns.Add(colvarDataDiploma)

				' Declared as a foreign key to D_Aluno but nullable, so a row can exist without
				' this reference.
				Dim colvarFk_Aluno As New TableSchema.TableColumn(schema)
				colvarFk_Aluno.ColumnName = "FK_Aluno"
				colvarFk_Aluno.DataType = DbType.Int32
				colvarFk_Aluno.MaxLength = 0
				colvarFk_Aluno.AutoIncrement = False
				colvarFk_Aluno.IsNullable = True
				colvarFk_Aluno.IsPrimaryKey = False
				colvarFk_Aluno.IsForeignKey = True
				colvarFk_Aluno.IsReadOnly = False
				colvarFk_Aluno.ForeignKeyTableName = "D_Aluno"
				schema.Columns.Add(colvarFk_Aluno)

				Dim colvarFk_NivelEnsino As New TableSchema.TableColumn(schema)
				colvarFk_NivelEnsino.ColumnName = "FK_NivelEnsino"
				colvarFk_NivelEnsino.DataType = DbType.Int32
				colvarFk_NivelEnsino.MaxLength = 0
				colvarFk_NivelEnsino.AutoIncrement = False
				colvarFk_NivelEnsino.IsNullable = True
				colvarFk_NivelEnsino.IsPrimaryKey = False
				colvarFk_NivelEnsino.IsForeignKey = True
				colvarFk_NivelEnsino.IsReadOnly = False
				colvarFk_NivelEnsino.ForeignKeyTableName = "D_NivelEnsino"
				schema.Columns.Add(colvarFk_NivelEnsino)

				' BaseSchema is assigned before the table is registered with the provider. From
				' then on the Schema property returns this same object.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_HabilitacoesCEFTipo5e6", schema)
			End If
		End Sub

		''' <summary>
		''' Reading Schema, not BaseSchema, makes sure the table definition is built before the
		''' query is created.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_HabilitacoesCEFTipo5e6")> _
		Public Property Pk_HabilitacoesCEFTipo5e6() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_HabilitacoesCEFTipo5e6)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_HabilitacoesCEFTipo5e6, value)
			End Set
		End Property

		<XmlAttribute("DataConclusao")> _
		Public Property DataConclusao() As DateTime
			Get
				' A null DataConclusao reads as 1900-01-01, so a stored 1900-01-01 and a null look
				' the same here. Use DataConclusaoHasValue to tell them apart.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataConclusao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				' The setter always stores a real date; the column can only be cleared back to
				' null through DataConclusaoHasValue.
				SetColumnValue(Columns.DataConclusao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataConclusaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataConclusao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes null. Setting True fills a null column with 1900-01-01 and
				' leaves an existing date unchanged, so it never overwrites a real value.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataConclusao)
				If Not value Then
					SetColumnValue(Columns.DataConclusao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataConclusao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("DataDiploma")> _
		Public Property DataDiploma() As DateTime
			Get
				' Same null-to-1900-01-01 mapping as DataConclusao; check DataDiplomaHasValue to
				' detect null.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDiploma)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataDiploma, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataDiplomaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDiploma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDiploma)
				If Not value Then
					SetColumnValue(Columns.DataDiploma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataDiploma, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
				' A null FK_Aluno reads as 0, which is indistinguishable from a stored 0; check
				' Fk_AlunoHasValue instead.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Aluno, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_AlunoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' True on a null column stores 0 as an actual value, so afterwards Fk_Aluno
				' returns 0 and Fk_AlunoHasValue returns True.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If Not value Then
					SetColumnValue(Columns.Fk_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Aluno, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_NivelEnsino")> _
		Public Property Fk_NivelEnsino() As Integer
			Get
				' Same null-to-0 mapping as Fk_Aluno.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_NivelEnsino, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_NivelEnsinoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino)
				If Not value Then
					SetColumnValue(Columns.Fk_NivelEnsino, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_NivelEnsino, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 depends on the add order in GetTableSchema, as do the other typed column
		''' properties.
		''' </summary>
		Public Shared ReadOnly Property Pk_HabilitacoesCEFTipo5e6Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataConclusaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DataDiplomaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_NivelEnsinoColumn() As TableSchema.TableColumn
			Get
				' FK_NivelEnsino is the last column added. A new column appended in GetTableSchema
				' would take index 5.
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These shared strings are the keys passed to GetColumnValue and SetColumnValue. They hold
		''' the database spelling, with "PK_" and "FK_" prefixes, while the matching properties use
		''' "Pk_" and "Fk_".
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_HabilitacoesCEFTipo5e6 As String = "PK_HabilitacoesCEFTipo5e6"
			Public Shared DataConclusao As String = "DataConclusao"
			Public Shared DataDiploma As String = "DataDiploma"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_NivelEnsino As String = "FK_NivelEnsino"
		End Structure
#End Region
	End Class
End Namespace
