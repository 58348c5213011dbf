Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_MatriculaAlunoPAF table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MatriculaAlunoPAF
		Inherits ActiveRecord(Of MatriculaAlunoPAF)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved row. The schema is ensured first, then SetDefaults runs, then MarkNew
		''' makes a later save perform an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults. Database defaults come from ForceDefaults only when
		''' useDatabaseDefaults is True, and MarkNew runs either way.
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
		''' Loads the stored row whose PK_MatriculaAlunoPAF equals keyID. It is not marked new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column; pass one of the Columns names, for example
		''' Columns.Fk_Matricula.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' The single route to GetTableSchema, shared by the constructors and the Schema property.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the table definition on first access when BaseSchema is Nothing, so shared
		''' members need no prior instance.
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
		''' Describes M_MatriculaAlunoPAF in dbo for the SubSonicProviderEnsinoBasico provider, then
		''' stores and registers it under the table name. Once the base class reports the schema
		''' initialized, nothing is rebuilt.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_MatriculaAlunoPAF", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Add order fixes the positional indexes used below. PK_MatriculaAlunoPAF is 0,
				' FK_Matricula 1, FK_ProfessorOrientador 2, Projecto 3 and DataNota 4.
				Dim colvarPk_MatriculaAlunoPAF As New TableSchema.TableColumn(schema)
				colvarPk_MatriculaAlunoPAF.ColumnName = "PK_MatriculaAlunoPAF"
				colvarPk_MatriculaAlunoPAF.DataType = DbType.Int32
				colvarPk_MatriculaAlunoPAF.MaxLength = 0
				colvarPk_MatriculaAlunoPAF.AutoIncrement = True
				colvarPk_MatriculaAlunoPAF.IsNullable = False
				colvarPk_MatriculaAlunoPAF.IsPrimaryKey = True
				colvarPk_MatriculaAlunoPAF.IsForeignKey = False
				colvarPk_MatriculaAlunoPAF.IsReadOnly = False
				schema.Columns.Add(colvarPk_MatriculaAlunoPAF)

				Dim colvarFk_Matricula As New TableSchema.TableColumn(schema)
				colvarFk_Matricula.ColumnName = "FK_Matricula"
				colvarFk_Matricula.DataType = DbType.Int32
				colvarFk_Matricula.MaxLength = 0
				colvarFk_Matricula.AutoIncrement = False
				colvarFk_Matricula.IsNullable = True
				colvarFk_Matricula.IsPrimaryKey = False
				colvarFk_Matricula.IsForeignKey = False
				colvarFk_Matricula.IsReadOnly = False
				schema.Columns.Add(colvarFk_Matricula)

				Dim colvarFk_ProfessorOrientador As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorOrientador.ColumnName = "FK_ProfessorOrientador"
				colvarFk_ProfessorOrientador.DataType = DbType.Int32
				colvarFk_ProfessorOrientador.MaxLength = 0
				colvarFk_ProfessorOrientador.AutoIncrement = False
				colvarFk_ProfessorOrientador.IsNullable = True
				colvarFk_ProfessorOrientador.IsPrimaryKey = False
				colvarFk_ProfessorOrientador.IsForeignKey = False
				colvarFk_ProfessorOrientador.IsReadOnly = False
				schema.Columns.Add(colvarFk_ProfessorOrientador)

				Dim colvarProjecto As New TableSchema.TableColumn(schema)
				colvarProjecto.ColumnName = "Projecto"
				' Projecto is a nullable String, so its property needs no HasValue helper: a
				' String can itself hold Nothing.
				colvarProjecto.DataType = DbType.String
				colvarProjecto.MaxLength = 0
				colvarProjecto.AutoIncrement = False
				colvarProjecto.IsNullable = True
				colvarProjecto.IsPrimaryKey = False
				colvarProjecto.IsForeignKey = False
				colvarProjecto.IsReadOnly = False
				schema.Columns.Add(colvarProjecto)

				Dim colvarDataNota As New TableSchema.TableColumn(schema)
				colvarDataNota.ColumnName = "DataNota"
				' DataNota is a nullable DateTime, which is why it gets the same
				' value-plus-HasValue pair as the integer keys.
				colvarDataNota.DataType = DbType.DateTime
				colvarDataNota.MaxLength = 0
				colvarDataNota.AutoIncrement = False
				colvarDataNota.IsNullable = True
				colvarDataNota.IsPrimaryKey = False
				colvarDataNota.IsForeignKey = False
				colvarDataNota.IsReadOnly = False
				schema.Columns.Add(colvarDataNota)

				' Assigned after the last column is added, so readers of Schema never see an
				' incomplete table.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_MatriculaAlunoPAF", schema)
			End If
		End Sub

		''' <summary>
		''' Built from Schema, so calling it first triggers schema construction.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_MatriculaAlunoPAF")> _
		Public Property Pk_MatriculaAlunoPAF() As Integer
			Get
				' The key is non-nullable, so it is read directly as Integer.
				Return GetColumnValue(Of Integer)(Columns.Pk_MatriculaAlunoPAF)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MatriculaAlunoPAF, value)
			End Set
		End Property

		<XmlAttribute("Fk_Matricula")> _
		Public Property Fk_Matricula() As Integer
			Get
				' A NULL FK_Matricula comes back as 0, indistinguishable from a stored 0 unless
				' Fk_MatriculaHasValue is checked. XML output, which reads this getter, shows 0
				' for NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Matricula, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_MatriculaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True writes 0 only when the column is NULL; for example, an
				' existing 12 stays 12.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula)
				If Not value Then
					SetColumnValue(Columns.Fk_Matricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Matricula, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ProfessorOrientador")> _
		Public Property Fk_ProfessorOrientador() As Integer
			Get
				' Same NULL-to-0 mapping for FK_ProfessorOrientador; check its HasValue property
				' to tell the cases apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorOrientador)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProfessorOrientador, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ProfessorOrientadorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorOrientador) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column; True fills a NULL with 0 and otherwise does nothing.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorOrientador)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorOrientador, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorOrientador, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Projecto")> _
		Public Property Projecto() As String
			Get
				' Returned as stored; String has no HasValue companion.
				Return GetColumnValue(Of String)(Columns.Projecto)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Projecto, value)
			End Set
		End Property

		<XmlAttribute("DataNota")> _
		Public Property DataNota() As DateTime
			Get
				' A NULL DataNota is returned as the fixed DateTime built on the next line instead
				' of throwing. A stored value equal to that constant cannot be told apart from
				' NULL without DataNotaHasValue.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNota)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataNota, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataNotaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNota) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True on a NULL column stores the same constant the getter
				' returns for NULL. DataNota therefore reads the same before and after, but the
				' column is no longer NULL. An existing date is left untouched.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNota)
				If Not value Then
					SetColumnValue(Columns.DataNota, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataNota, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is the key because it is added first.
		''' </summary>
		Public Shared ReadOnly Property Pk_MatriculaAlunoPAFColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorOrientadorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property ProjectoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4 is DataNota, the last of the five columns added.
		''' </summary>
		Public Shared ReadOnly Property DataNotaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column names used by the properties and the columnName constructor. The x field exists
		''' because a Visual Basic Structure needs at least one instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_MatriculaAlunoPAF As String = "PK_MatriculaAlunoPAF"
			Public Shared Fk_Matricula As String = "FK_Matricula"
			Public Shared Fk_ProfessorOrientador As String = "FK_ProfessorOrientador"
			Public Shared Projecto As String = "Projecto"
			Public Shared DataNota As String = "DataNota"
		End Structure
#End Region
	End Class
End Namespace
