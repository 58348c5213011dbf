Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_SintesesDominiosFinal table.
	''' </summary>
	<Serializable()> _
	Public Partial Class SintesesDominiosFinal
		Inherits ActiveRecord(Of SintesesDominiosFinal)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record. SetSQLProps runs first so the table schema exists before defaults
		''' are applied. MarkNew then flags the object as not yet stored.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls InitSetDefaults.
		''' ForceDefaults runs only when useDatabaseDefaults is True, so New(False) gives a new
		''' record with neither default step applied.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' The one place through which constructors apply SetDefaults. The keyed and by-column
		''' constructors call it before they load, so the load comes after the defaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by primary key. There is no MarkNew call here, so whether the
		''' object counts as new is left to LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a single column match. columnName should be a database column name from
		''' Columns, for example Columns.Fk_Aluno, which holds "FK_Aluno".
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared, so the static Schema accessor can call it without an instance. It only delegates
		''' to GetTableSchema, so repeated calls cost just the initialization check.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first use. Static callers such as CreateQuery and the typed column
		''' properties therefore work before any record has been constructed.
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
			' This guard makes the build happen once. A later call finds the schema initialized
			' and returns without touching BaseSchema or the provider.
			If Not IsSchemaInitialized Then
				' The provider name here must match the one used to register the schema at the end
				' of this method.
				Dim schema As New TableSchema.Table("M_SintesesDominiosFinal", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in a fixed order, and the typed column properties read them
				' back by position. This key column must therefore stay at index 0.
				Dim colvarPk_StinteseDominiosFinal As New TableSchema.TableColumn(schema)
				colvarPk_StinteseDominiosFinal.ColumnName = "PK_StinteseDominiosFinal"
				colvarPk_StinteseDominiosFinal.DataType = DbType.Int32
				colvarPk_StinteseDominiosFinal.MaxLength = 0
				colvarPk_StinteseDominiosFinal.AutoIncrement = True
				colvarPk_StinteseDominiosFinal.IsNullable = False
				colvarPk_StinteseDominiosFinal.IsPrimaryKey = True
				colvarPk_StinteseDominiosFinal.IsForeignKey = False
				colvarPk_StinteseDominiosFinal.IsReadOnly = False
				schema.Columns.Add(colvarPk_StinteseDominiosFinal)

				Dim colvarAnoLectivo As New TableSchema.TableColumn(schema)
				colvarAnoLectivo.ColumnName = "AnoLectivo"
				colvarAnoLectivo.DataType = DbType.Int32
				colvarAnoLectivo.MaxLength = 0
				colvarAnoLectivo.AutoIncrement = False
				colvarAnoLectivo.IsNullable = True
				colvarAnoLectivo.IsPrimaryKey = False
				colvarAnoLectivo.IsForeignKey = False
				colvarAnoLectivo.IsReadOnly = False
				schema.Columns.Add(colvarAnoLectivo)

				' Index 2. It is declared with IsForeignKey False, so this schema records only a
				' nullable Int32 and no relation.
				Dim colvarFk_Dominio As New TableSchema.TableColumn(schema)
				colvarFk_Dominio.ColumnName = "FK_Dominio"
				colvarFk_Dominio.DataType = DbType.Int32
				colvarFk_Dominio.MaxLength = 0
				colvarFk_Dominio.AutoIncrement = False
				colvarFk_Dominio.IsNullable = True
				colvarFk_Dominio.IsPrimaryKey = False
				colvarFk_Dominio.IsForeignKey = False
				colvarFk_Dominio.IsReadOnly = False
				schema.Columns.Add(colvarFk_Dominio)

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

				' Index 4 and the only text column. Unlike the integer columns, its property
				' passes null through instead of mapping it to 0.
				Dim colvarSinteseDominiosFinal As New TableSchema.TableColumn(schema)
				colvarSinteseDominiosFinal.ColumnName = "SinteseDominiosFinal"
				colvarSinteseDominiosFinal.DataType = DbType.String
				colvarSinteseDominiosFinal.MaxLength = 0
				colvarSinteseDominiosFinal.AutoIncrement = False
				colvarSinteseDominiosFinal.IsNullable = True
				colvarSinteseDominiosFinal.IsPrimaryKey = False
				colvarSinteseDominiosFinal.IsForeignKey = False
				colvarSinteseDominiosFinal.IsReadOnly = False
				schema.Columns.Add(colvarSinteseDominiosFinal)

				' Index 5, the last column. A column appended after it would become index 6 and
				' would need its own typed accessor.
				Dim colvarFk_Aluno As New TableSchema.TableColumn(schema)
				colvarFk_Aluno.ColumnName = "FK_Aluno"
				colvarFk_Aluno.DataType = DbType.Int32
				colvarFk_Aluno.MaxLength = 0
				colvarFk_Aluno.AutoIncrement = False
				colvarFk_Aluno.IsNullable = True
				colvarFk_Aluno.IsPrimaryKey = False
				colvarFk_Aluno.IsForeignKey = False
				colvarFk_Aluno.IsReadOnly = False
				schema.Columns.Add(colvarFk_Aluno)

				' BaseSchema is what the Schema property returns and checks for Nothing before
				' rebuilding.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_SintesesDominiosFinal", schema)
			End If
		End Sub

		''' <summary>
		''' Each call returns a new Query bound to this table. Reading Schema builds the schema
		''' first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Reads the key as a plain Integer with no null handling. The XML attribute name differs
		''' in case from the database column "PK_StinteseDominiosFinal".
		''' </summary>
		<XmlAttribute("Pk_StinteseDominiosFinal")> _
		Public Property Pk_StinteseDominiosFinal() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_StinteseDominiosFinal)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_StinteseDominiosFinal, value)
			End Set
		End Property

		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				' A null column comes back as 0, so a stored 0 and a missing value look the same.
				' AnoLectivoHasValue tells them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoLectivo, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this derived flag out of serialized output. It stores nothing of its own
		''' and reads AnoLectivo's column.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to null. True writes 0 only when the column is null, so
				' an existing value such as 3 stays 3.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Dominio")> _
		Public Property Fk_Dominio() As Integer
			Get
				' Null maps to 0, as with AnoLectivo. Check Fk_DominioHasValue before treating 0
				' as a stored value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Dominio)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Dominio, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_DominioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Dominio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Dominio)
				If Not value Then
					SetColumnValue(Columns.Fk_Dominio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Dominio, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Matricula")> _
		Public Property Fk_Matricula() As Integer
			Get
				' Null maps to 0. The setter always writes a non-null Integer, so clearing the
				' column takes Fk_MatriculaHasValue = False.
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
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula)
				If Not value Then
					SetColumnValue(Columns.Fk_Matricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Matricula, 0)
				End If
			End Set
		End Property

		<XmlAttribute("SinteseDominiosFinal")> _
		Public Property SinteseDominiosFinal() As String
			Get
				' Returns the column as stored, so callers must handle null.
				Return GetColumnValue(Of String)(Columns.SinteseDominiosFinal)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.SinteseDominiosFinal, value)
			End Set
		End Property

		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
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
				' False stores null. True fills a null column with 0 and otherwise leaves the
				' value alone.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If Not value Then
					SetColumnValue(Columns.Fk_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Aluno, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Reads Columns(0) by position, so it relies on the key being the first column added in
		''' GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_StinteseDominiosFinalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Positions 1 to 5 follow the order of the Add calls. Reordering those calls would make
		''' these accessors return the wrong columns.
		''' </summary>
		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DominioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property SinteseDominiosFinalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These are the column name strings passed to GetColumnValue, SetColumnValue and
		''' LoadByParam. Each must equal the ColumnName set in GetTableSchema.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a structure to declare at least one instance field, and this
			''' member meets that rule. The shared names are the part in use.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_StinteseDominiosFinal As String = "PK_StinteseDominiosFinal"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared Fk_Dominio As String = "FK_Dominio"
			Public Shared Fk_Matricula As String = "FK_Matricula"
			Public Shared SinteseDominiosFinal As String = "SinteseDominiosFinal"
			Public Shared Fk_Aluno As String = "FK_Aluno"
		End Structure
#End Region
	End Class
End Namespace
