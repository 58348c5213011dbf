Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_PreMatriculasDisciplinas12anos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class PreMatriculasDisciplinas12ano
		Inherits ActiveRecord(Of PreMatriculasDisciplinas12ano)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new unsaved row for M_PreMatriculasDisciplinas12anos. The schema is ensured
		''' first so that SetDefaults and MarkNew work against a registered table.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Passing False yields a new record with no defaults applied. Passing True calls
		''' ForceDefaults instead of SetDefaults.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' This wrapper keeps the default-setting step identical across the parameterless, key and
		''' column constructors.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' keyID is compared with PK_PreMatriculasDisciplinas12anos, the single column flagged
		''' IsPrimaryKey in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' For example, New(Columns.Fk_RenovacaoMatricula, 42) loads by that column. Using the
		''' Columns field guarantees the spelling matches the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this before touching column values, so the schema is always in
		''' place before any row is loaded or defaulted.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' BaseSchema stays Nothing until some constructor or this getter has run GetTableSchema.
		''' CreateQuery and the typed column accessors rely on this getter to trigger that build.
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
		''' Six columns are added in this order: the key, AnoEscolarMatriculaDisciplina,
		''' FK_Disciplina, FK_GrupoOpcaoDisciplinar, FK_RenovacaoMatricula and FK_TipoDisciplina.
		''' Because AnoEscolarMatriculaDisciplina sits at index 1, every FK column is one index
		''' higher than in PreMatriculasDisciplinas10ano; for example, Fk_DisciplinaColumn is
		''' Columns(2) here.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_PreMatriculasDisciplinas12anos", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key column name ends in "anos", unlike the singular class name. The
				' property, its XmlAttribute and Columns.Pk_PreMatriculasDisciplinas12anos use the
				' same spelling, so renaming it means changing all of them together.
				Dim colvarPk_PreMatriculasDisciplinas12anos As New TableSchema.TableColumn(schema)
				colvarPk_PreMatriculasDisciplinas12anos.ColumnName = "PK_PreMatriculasDisciplinas12anos"
				colvarPk_PreMatriculasDisciplinas12anos.DataType = DbType.Int32
				colvarPk_PreMatriculasDisciplinas12anos.MaxLength = 0
				colvarPk_PreMatriculasDisciplinas12anos.AutoIncrement = True
				colvarPk_PreMatriculasDisciplinas12anos.IsNullable = False
				colvarPk_PreMatriculasDisciplinas12anos.IsPrimaryKey = True
				colvarPk_PreMatriculasDisciplinas12anos.IsForeignKey = False
				colvarPk_PreMatriculasDisciplinas12anos.IsReadOnly = False
				schema.Columns.Add(colvarPk_PreMatriculasDisciplinas12anos)

				' This is a nullable Int32 with no foreign-key flag. It is read through
				' AnoEscolarMatriculaDisciplina, which turns NULL into 0.
				Dim colvarAnoEscolarMatriculaDisciplina As New TableSchema.TableColumn(schema)
				colvarAnoEscolarMatriculaDisciplina.ColumnName = "AnoEscolarMatriculaDisciplina"
				colvarAnoEscolarMatriculaDisciplina.DataType = DbType.Int32
				colvarAnoEscolarMatriculaDisciplina.MaxLength = 0
				colvarAnoEscolarMatriculaDisciplina.AutoIncrement = False
				colvarAnoEscolarMatriculaDisciplina.IsNullable = True
				colvarAnoEscolarMatriculaDisciplina.IsPrimaryKey = False
				colvarAnoEscolarMatriculaDisciplina.IsForeignKey = False
				colvarAnoEscolarMatriculaDisciplina.IsReadOnly = False
				schema.Columns.Add(colvarAnoEscolarMatriculaDisciplina)

				' Like the other FK_ columns, this one is declared with IsForeignKey False, so the
				' schema carries no link to another table.
				Dim colvarFk_Disciplina As New TableSchema.TableColumn(schema)
				colvarFk_Disciplina.ColumnName = "FK_Disciplina"
				colvarFk_Disciplina.DataType = DbType.Int32
				colvarFk_Disciplina.MaxLength = 0
				colvarFk_Disciplina.AutoIncrement = False
				colvarFk_Disciplina.IsNullable = True
				colvarFk_Disciplina.IsPrimaryKey = False
				colvarFk_Disciplina.IsForeignKey = False
				colvarFk_Disciplina.IsReadOnly = False
				schema.Columns.Add(colvarFk_Disciplina)

				Dim colvarFk_GrupoOpcaoDisciplinar As New TableSchema.TableColumn(schema)
				colvarFk_GrupoOpcaoDisciplinar.ColumnName = "FK_GrupoOpcaoDisciplinar"
				colvarFk_GrupoOpcaoDisciplinar.DataType = DbType.Int32
				colvarFk_GrupoOpcaoDisciplinar.MaxLength = 0
				colvarFk_GrupoOpcaoDisciplinar.AutoIncrement = False
				colvarFk_GrupoOpcaoDisciplinar.IsNullable = True
				colvarFk_GrupoOpcaoDisciplinar.IsPrimaryKey = False
				colvarFk_GrupoOpcaoDisciplinar.IsForeignKey = False
				colvarFk_GrupoOpcaoDisciplinar.IsReadOnly = False
				schema.Columns.Add(colvarFk_GrupoOpcaoDisciplinar)

				Dim colvarFk_RenovacaoMatricula As New TableSchema.TableColumn(schema)
				colvarFk_RenovacaoMatricula.ColumnName = "FK_RenovacaoMatricula"
				colvarFk_RenovacaoMatricula.DataType = DbType.Int32
				colvarFk_RenovacaoMatricula.MaxLength = 0
				colvarFk_RenovacaoMatricula.AutoIncrement = False
				colvarFk_RenovacaoMatricula.IsNullable = True
				colvarFk_RenovacaoMatricula.IsPrimaryKey = False
				colvarFk_RenovacaoMatricula.IsForeignKey = False
				colvarFk_RenovacaoMatricula.IsReadOnly = False
				schema.Columns.Add(colvarFk_RenovacaoMatricula)

				Dim colvarFk_TipoDisciplina As New TableSchema.TableColumn(schema)
				colvarFk_TipoDisciplina.ColumnName = "FK_TipoDisciplina"
				colvarFk_TipoDisciplina.DataType = DbType.Int32
				colvarFk_TipoDisciplina.MaxLength = 0
				colvarFk_TipoDisciplina.AutoIncrement = False
				colvarFk_TipoDisciplina.IsNullable = True
				colvarFk_TipoDisciplina.IsPrimaryKey = False
				colvarFk_TipoDisciplina.IsForeignKey = False
				colvarFk_TipoDisciplina.IsReadOnly = False
				schema.Columns.Add(colvarFk_TipoDisciplina)

				' The table is registered under the same name passed to the Table constructor
				' above, so the provider's key and the schema's own table name stay identical.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_PreMatriculasDisciplinas12anos", schema)
			End If
		End Sub

		''' <summary>
		''' The returned Query is bound to this record's schema, so any column names used with it
		''' should come from Columns.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' This is a non-nullable Integer read because the key column is declared IsNullable False,
		''' so no NULL-to-0 mapping is needed.
		''' </summary>
		<XmlAttribute("Pk_PreMatriculasDisciplinas12anos")> _
		Public Property Pk_PreMatriculasDisciplinas12anos() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_PreMatriculasDisciplinas12anos)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_PreMatriculasDisciplinas12anos, value)
			End Set
		End Property

		''' <summary>
		''' Example: a row where the column is NULL reads 0, and
		''' AnoEscolarMatriculaDisciplinaHasValue reads False. A row holding 12 reads 12 and True.
		''' </summary>
		<XmlAttribute("AnoEscolarMatriculaDisciplina")> _
		Public Property AnoEscolarMatriculaDisciplina() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoEscolarMatriculaDisciplina)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoEscolarMatriculaDisciplina, value)
			End Set
		End Property

		''' <summary>
		''' The setter changes the column in only two cases. False always clears it to NULL, and
		''' True fills in 0 only when it is currently NULL, so setting True never overwrites an
		''' existing value.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoEscolarMatriculaDisciplinaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoEscolarMatriculaDisciplina) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoEscolarMatriculaDisciplina)
				If Not value Then
					SetColumnValue(Columns.AnoEscolarMatriculaDisciplina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoEscolarMatriculaDisciplina, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL FK_Disciplina reads as 0 here. Check Fk_DisciplinaHasValue before treating 0 as a
		''' real reference.
		''' </summary>
		<XmlAttribute("Fk_Disciplina")> _
		Public Property Fk_Disciplina() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Disciplina, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_DisciplinaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina)
				If Not value Then
					SetColumnValue(Columns.Fk_Disciplina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Disciplina, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_GrupoOpcaoDisciplinar")> _
		Public Property Fk_GrupoOpcaoDisciplinar() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_GrupoOpcaoDisciplinar)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_GrupoOpcaoDisciplinar, value)
			End Set
		End Property

		''' <summary>
		''' Writing False then True resets a stored value to 0. The first write clears the column to
		''' NULL, and the second then fills in 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_GrupoOpcaoDisciplinarHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_GrupoOpcaoDisciplinar) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_GrupoOpcaoDisciplinar)
				If Not value Then
					SetColumnValue(Columns.Fk_GrupoOpcaoDisciplinar, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_GrupoOpcaoDisciplinar, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_RenovacaoMatricula")> _
		Public Property Fk_RenovacaoMatricula() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RenovacaoMatricula)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_RenovacaoMatricula, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_RenovacaoMatriculaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RenovacaoMatricula) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RenovacaoMatricula)
				If Not value Then
					SetColumnValue(Columns.Fk_RenovacaoMatricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_RenovacaoMatricula, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' This property reads NULL as 0 in the same way as the other nullable integer properties
		''' of this record.
		''' </summary>
		<XmlAttribute("Fk_TipoDisciplina")> _
		Public Property Fk_TipoDisciplina() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoDisciplina)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoDisciplina, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TipoDisciplinaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoDisciplina) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoDisciplina)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoDisciplina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoDisciplina, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Reads by position, so this stays the key only while GetTableSchema adds the key column
		''' first.
		''' </summary>
		Public Shared ReadOnly Property Pk_PreMatriculasDisciplinas12anosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1 here; keep it in step with the column order in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property AnoEscolarMatriculaDisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' This is Columns(2) rather than Columns(1) because of the extra year column at index 1.
		''' </summary>
		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_GrupoOpcaoDisciplinarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_RenovacaoMatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoDisciplinaColumn() As TableSchema.TableColumn
			Get
				' Columns(5) is the last of the six columns.
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' x exists only to satisfy the Visual Basic rule that a structure must have an instance
		''' member. The column names themselves are shared fields.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			''' <summary>
			''' The value must match the ColumnName given to the key column in GetTableSchema,
			''' including the "anos" ending and the upper-case PK_.
			''' </summary>
			Public Shared Pk_PreMatriculasDisciplinas12anos As String = "PK_PreMatriculasDisciplinas12anos"
			Public Shared AnoEscolarMatriculaDisciplina As String = "AnoEscolarMatriculaDisciplina"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared Fk_GrupoOpcaoDisciplinar As String = "FK_GrupoOpcaoDisciplinar"
			Public Shared Fk_RenovacaoMatricula As String = "FK_RenovacaoMatricula"
			Public Shared Fk_TipoDisciplina As String = "FK_TipoDisciplina"
		End Structure
#End Region
	End Class
End Namespace
