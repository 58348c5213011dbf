Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the P_ProfessorPresenteSumario table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ProfessorPresenteSumario
		Inherits ActiveRecord(Of ProfessorPresenteSumario)

#Region ".ctors and Default Settings"
		''' <summary>
		''' SetSQLProps runs before SetDefaults so the schema exists when defaults are applied.
		''' MarkNew then marks the record as unsaved.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' SetDefaults is skipped here. Defaults come only from ForceDefaults, and only when
		''' useDatabaseDefaults is True; otherwise the columns are left unset.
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
		''' Fetches the row with this primary key. Unlike the other constructors, the record is not
		''' marked new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Fetches by an arbitrary column name and value; the Columns structure supplies valid
		''' names.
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
		''' Calls SetSQLProps when BaseSchema is still Nothing, so every static member that goes
		''' through Schema gets a built table description.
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
		''' Runs its body once per IsSchemaInitialized state, then publishes the table through
		''' BaseSchema and the SubSonicProviderEnsinoBasico provider. Columns are added in index
		''' order 0 to 2, matching the typed column properties.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("P_ProfessorPresenteSumario", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Primary key is non-nullable and auto-incrementing. It is read with a plain
				' Integer getter, unlike the nullable columns below.
				Dim colvarPk_ProfessorPresenteSumario As New TableSchema.TableColumn(schema)
				colvarPk_ProfessorPresenteSumario.ColumnName = "PK_ProfessorPresenteSumario"
				colvarPk_ProfessorPresenteSumario.DataType = DbType.Int32
				colvarPk_ProfessorPresenteSumario.MaxLength = 0
				colvarPk_ProfessorPresenteSumario.AutoIncrement = True
				colvarPk_ProfessorPresenteSumario.IsNullable = False
				colvarPk_ProfessorPresenteSumario.IsPrimaryKey = True
				colvarPk_ProfessorPresenteSumario.IsForeignKey = False
				colvarPk_ProfessorPresenteSumario.IsReadOnly = False
				schema.Columns.Add(colvarPk_ProfessorPresenteSumario)

				' FK_Professor and FK_ProfessorSumario are nullable Int32 columns with
				' IsForeignKey False.
				Dim colvarFk_Professor As New TableSchema.TableColumn(schema)
				colvarFk_Professor.ColumnName = "FK_Professor"
				colvarFk_Professor.DataType = DbType.Int32
				colvarFk_Professor.MaxLength = 0
				colvarFk_Professor.AutoIncrement = False
				colvarFk_Professor.IsNullable = True
				colvarFk_Professor.IsPrimaryKey = False
				colvarFk_Professor.IsForeignKey = False
				colvarFk_Professor.IsReadOnly = False
				schema.Columns.Add(colvarFk_Professor)

				Dim colvarFk_ProfessorSumario As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorSumario.ColumnName = "FK_ProfessorSumario"
				colvarFk_ProfessorSumario.DataType = DbType.Int32
				colvarFk_ProfessorSumario.MaxLength = 0
				colvarFk_ProfessorSumario.AutoIncrement = False
				colvarFk_ProfessorSumario.IsNullable = True
				colvarFk_ProfessorSumario.IsPrimaryKey = False
				colvarFk_ProfessorSumario.IsForeignKey = False
				colvarFk_ProfessorSumario.IsReadOnly = False
				schema.Columns.Add(colvarFk_ProfessorSumario)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("P_ProfessorPresenteSumario", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ProfessorPresenteSumario")> _
		Public Property Pk_ProfessorPresenteSumario() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ProfessorPresenteSumario)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ProfessorPresenteSumario, value)
			End Set
		End Property

		<XmlAttribute("Fk_Professor")> _
		Public Property Fk_Professor() As Integer
			Get
				' Null becomes 0, so reading 0 does not prove a stored 0; check
				' Fk_ProfessorHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Professor, value)
			End Set
		End Property

		''' <summary>
		''' Not serialized to XML. False writes null. True writes 0 only when the column is
		''' currently null, for example null becomes 0 and 7 stays 7.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ProfessorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor)
				If Not value Then
					SetColumnValue(Columns.Fk_Professor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Professor, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ProfessorSumario")> _
		Public Property Fk_ProfessorSumario() As Integer
			Get
				' Same null-to-0 rule as Fk_Professor.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorSumario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProfessorSumario, value)
			End Set
		End Property

		''' <summary>
		''' Behaves like Fk_ProfessorHasValue for FK_ProfessorSumario: False clears to null, and
		''' True fills a null with 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ProfessorSumarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorSumario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorSumario)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorSumario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorSumario, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Indexes 0, 1 and 2 must track the Add order in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_ProfessorPresenteSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name strings shared by all accessors. As mutable Shared fields, changing one
		''' redirects every property that uses it.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Present only because a Visual Basic structure needs at least one instance member.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ProfessorPresenteSumario As String = "PK_ProfessorPresenteSumario"
			Public Shared Fk_Professor As String = "FK_Professor"
			Public Shared Fk_ProfessorSumario As String = "FK_ProfessorSumario"
		End Structure
#End Region
	End Class
End Namespace
