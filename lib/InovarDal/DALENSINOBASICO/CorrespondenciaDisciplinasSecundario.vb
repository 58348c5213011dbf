Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the C_CorrespondenciaDisciplinasSecundarios table.
	''' </summary>
	<Serializable()> _
	Public Partial Class CorrespondenciaDisciplinasSecundario
		Inherits ActiveRecord(Of CorrespondenciaDisciplinasSecundario)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank row: the shared table description is set up first, then the class
		''' defaults are applied through InitSetDefaults, and finally MarkNew flags the instance as
		''' not yet stored in the table.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Differs from the parameterless constructor in skipping SetDefaults: with
		''' useDatabaseDefaults True, ForceDefaults is applied instead, and with False the row is
		''' marked new with no defaults applied at all.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Gives the constructors that want class defaults one shared call to SetDefaults; the
		''' Boolean constructor deliberately bypasses it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Fills the instance from the row whose primary key equals keyID; unlike the blank-row
		''' constructors it never calls MarkNew, so the instance's state comes from the load.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Fills the instance from the row matching columnName = columnValue; columnName should be
		''' one of the strings in the Columns structure, for example
		''' Columns.Id_Disciplina_Secundario.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this before anything else, so the table description exists
		''' before defaults or loading touch any column.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily, so shared members such as CreateQuery and the typed column
		''' accessors work even when no instance has been constructed yet.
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
		''' The IsSchemaInitialized guard means the description is built and registered with the
		''' provider once; every later call returns without doing anything.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table name given here and the one passed to AddSchema below must stay
				' identical, and the provider name must match a configured SubSonic provider.
				Dim schema As New TableSchema.Table("C_CorrespondenciaDisciplinasSecundarios", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The order of the Adds fixes the indexes used by the typed column accessors: the
				' key is 0, Id_Disciplina_Secundario is 1 and Id_Disciplina_Secundario_Codigo is
				' 2. Reordering or inserting a column shifts them.
				Dim colvarPk_CorrespondenciaDisciplinasSecundarios As New TableSchema.TableColumn(schema)
				colvarPk_CorrespondenciaDisciplinasSecundarios.ColumnName = "PK_CorrespondenciaDisciplinasSecundarios"
				colvarPk_CorrespondenciaDisciplinasSecundarios.DataType = DbType.Int32
				colvarPk_CorrespondenciaDisciplinasSecundarios.MaxLength = 0
				' The key is marked AutoIncrement and not nullable, meaning the database supplies
				' its value on insert.
				colvarPk_CorrespondenciaDisciplinasSecundarios.AutoIncrement = True
				colvarPk_CorrespondenciaDisciplinasSecundarios.IsNullable = False
				colvarPk_CorrespondenciaDisciplinasSecundarios.IsPrimaryKey = True
				colvarPk_CorrespondenciaDisciplinasSecundarios.IsForeignKey = False
				colvarPk_CorrespondenciaDisciplinasSecundarios.IsReadOnly = False
				schema.Columns.Add(colvarPk_CorrespondenciaDisciplinasSecundarios)

				' Both data columns are nullable Int32, which is why their properties below pair
				' an Integer value with a HasValue flag.
				Dim colvarId_Disciplina_Secundario As New TableSchema.TableColumn(schema)
				colvarId_Disciplina_Secundario.ColumnName = "Id_Disciplina_Secundario"
				colvarId_Disciplina_Secundario.DataType = DbType.Int32
				colvarId_Disciplina_Secundario.MaxLength = 0
				colvarId_Disciplina_Secundario.AutoIncrement = False
				colvarId_Disciplina_Secundario.IsNullable = True
				colvarId_Disciplina_Secundario.IsPrimaryKey = False
				colvarId_Disciplina_Secundario.IsForeignKey = False
				colvarId_Disciplina_Secundario.IsReadOnly = False
				schema.Columns.Add(colvarId_Disciplina_Secundario)

				Dim colvarId_Disciplina_Secundario_Codigo As New TableSchema.TableColumn(schema)
				colvarId_Disciplina_Secundario_Codigo.ColumnName = "Id_Disciplina_Secundario_Codigo"
				colvarId_Disciplina_Secundario_Codigo.DataType = DbType.Int32
				colvarId_Disciplina_Secundario_Codigo.MaxLength = 0
				colvarId_Disciplina_Secundario_Codigo.AutoIncrement = False
				colvarId_Disciplina_Secundario_Codigo.IsNullable = True
				colvarId_Disciplina_Secundario_Codigo.IsPrimaryKey = False
				colvarId_Disciplina_Secundario_Codigo.IsForeignKey = False
				colvarId_Disciplina_Secundario_Codigo.IsReadOnly = False
				schema.Columns.Add(colvarId_Disciplina_Secundario_Codigo)

				' BaseSchema is assigned before the provider registration, so the Schema property
				' can already return this table.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("C_CorrespondenciaDisciplinasSecundarios", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a fresh query bound to this table; it goes through Schema so the description is
		''' built on demand.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_CorrespondenciaDisciplinasSecundarios")> _
		Public Property Pk_CorrespondenciaDisciplinasSecundarios() As Integer
			Get
				' Read as a plain Integer with no NULL check, because the key column is declared
				' not nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_CorrespondenciaDisciplinasSecundarios)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_CorrespondenciaDisciplinasSecundarios, value)
			End Set
		End Property

		<XmlAttribute("Id_Disciplina_Secundario")> _
		Public Property Id_Disciplina_Secundario() As Integer
			Get
				' A NULL column reads as 0, so a stored 0 and a missing value look the same here;
				' Id_Disciplina_SecundarioHasValue tells them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Disciplina_Secundario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_Disciplina_Secundario, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Id_Disciplina_SecundarioHasValue() As Boolean
			Get
				' True for any stored value, 0 included; False only for NULL.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Disciplina_Secundario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Disciplina_Secundario)
				' Setting False writes NULL. Setting True fills in 0 only when the column is NULL
				' and keeps any existing value. For example, NULL set True becomes 0, 12 set True
				' stays 12, and 12 set False becomes NULL.
				If Not value Then
					SetColumnValue(Columns.Id_Disciplina_Secundario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_Disciplina_Secundario, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Id_Disciplina_Secundario_Codigo")> _
		Public Property Id_Disciplina_Secundario_Codigo() As Integer
			Get
				' Follows the same NULL-to-0 mapping as Id_Disciplina_Secundario; check
				' Id_Disciplina_Secundario_CodigoHasValue to detect NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Disciplina_Secundario_Codigo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_Disciplina_Secundario_Codigo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Id_Disciplina_Secundario_CodigoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Disciplina_Secundario_Codigo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Disciplina_Secundario_Codigo)
				' Follows the same rule: False clears to NULL, and True only replaces NULL with 0.
				If Not value Then
					SetColumnValue(Columns.Id_Disciplina_Secundario_Codigo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_Disciplina_Secundario_Codigo, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_CorrespondenciaDisciplinasSecundariosColumn() As TableSchema.TableColumn
			Get
				' Positional lookup that depends on the key being the first column added in
				' GetTableSchema.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Id_Disciplina_SecundarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Id_Disciplina_Secundario_CodigoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column-name strings given to GetColumnValue and SetColumnValue. Each must
		''' equal the ColumnName set in GetTableSchema, including the "PK_" casing that differs from
		''' the property name.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a Structure to declare at least one instance member; this
			''' field meets that requirement and holds no data.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_CorrespondenciaDisciplinasSecundarios As String = "PK_CorrespondenciaDisciplinasSecundarios"
			Public Shared Id_Disciplina_Secundario As String = "Id_Disciplina_Secundario"
			Public Shared Id_Disciplina_Secundario_Codigo As String = "Id_Disciplina_Secundario_Codigo"
		End Structure
#End Region
	End Class
End Namespace
