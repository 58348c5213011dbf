Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_DominioMeta table.
	''' </summary>
	<Serializable()> _
	Public Partial Class DominioMetum
		Inherits ActiveRecord(Of DominioMetum)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Maps rows of the dbo.M_DominioMeta table on the SubSonicProviderEnsinoBasico provider to
		''' a SubSonic ActiveRecord with four columns. Each constructor builds or reuses the shared
		''' schema through SetSQLProps before applying defaults, loading or marking the record new.
		''' GetTableSchema builds the columns once, stores them in BaseSchema and registers them
		''' with the provider. The Schema property and CreateQuery build it lazily on first use.
		''' Nullable integer columns read NULL as 0, with HasValue properties exposing and setting
		''' the NULL state, and the typed column accessors index the schema by the order columns
		''' were added.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' SetDefaults is not called on this path. ForceDefaults runs only when useDatabaseDefaults
		''' is True, and MarkNew follows in both cases.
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
		''' Loads by PK_DominioMeta after applying defaults, without calling MarkNew, so the
		''' record's state comes from the load.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should be one of the database names in Columns, such as
		''' Columns.Fk_DistribuicaoCurricular, which is FK_DistribuicaoCurricular in the database.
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
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' The add order PK_DominioMeta, AnoLectivo, FK_DistribuicaoCurricular, Designacao fixes
		''' the indexes 0 to 3 used by the typed column accessors, so it must not change
		''' independently of them.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_DominioMeta", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_DominioMeta As New TableSchema.TableColumn(schema)
				colvarPk_DominioMeta.ColumnName = "PK_DominioMeta"
				colvarPk_DominioMeta.DataType = DbType.Int32
				colvarPk_DominioMeta.MaxLength = 0
				' Auto-increment, non-nullable key, so new records do not need a key value before
				' insert.
				colvarPk_DominioMeta.AutoIncrement = True
				colvarPk_DominioMeta.IsNullable = False
				colvarPk_DominioMeta.IsPrimaryKey = True
				colvarPk_DominioMeta.IsForeignKey = False
				colvarPk_DominioMeta.IsReadOnly = False
				schema.Columns.Add(colvarPk_DominioMeta)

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

				Dim colvarFk_DistribuicaoCurricular As New TableSchema.TableColumn(schema)
				colvarFk_DistribuicaoCurricular.ColumnName = "FK_DistribuicaoCurricular"
				colvarFk_DistribuicaoCurricular.DataType = DbType.Int32
				colvarFk_DistribuicaoCurricular.MaxLength = 0
				colvarFk_DistribuicaoCurricular.AutoIncrement = False
				' Nullable and flagged IsForeignKey False, so the schema does not tie a meta entry
				' to any other table.
				colvarFk_DistribuicaoCurricular.IsNullable = True
				colvarFk_DistribuicaoCurricular.IsPrimaryKey = False
				colvarFk_DistribuicaoCurricular.IsForeignKey = False
				colvarFk_DistribuicaoCurricular.IsReadOnly = False
				schema.Columns.Add(colvarFk_DistribuicaoCurricular)

				Dim colvarDesignacao As New TableSchema.TableColumn(schema)
				colvarDesignacao.ColumnName = "Designacao"
				colvarDesignacao.DataType = DbType.String
				colvarDesignacao.MaxLength = 0
				colvarDesignacao.AutoIncrement = False
				colvarDesignacao.IsNullable = True
				colvarDesignacao.IsPrimaryKey = False
				colvarDesignacao.IsForeignKey = False
				colvarDesignacao.IsReadOnly = False
				schema.Columns.Add(colvarDesignacao)

				' Once BaseSchema is set, Schema stops rebuilding. The registration name
				' M_DominioMeta matches the table name given to the Table constructor above.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_DominioMeta", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_DominioMeta")> _
		Public Property Pk_DominioMeta() As Integer
			Get
				' Read as a plain Integer because the key column is non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_DominioMeta)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_DominioMeta, value)
			End Set
		End Property

		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				' NULL becomes 0, so AnoLectivoHasValue is the only way to tell a missing year
				' from a stored 0.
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

		<XmlIgnore()> _
		Public Property AnoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True writes 0 only when the column is NULL and otherwise
				' keeps the current value, so setting True on a value of 5 leaves 5.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_DistribuicaoCurricular")> _
		Public Property Fk_DistribuicaoCurricular() As Integer
			Get
				' NULL reads as 0, as does the XML attribute produced from this getter, because
				' Fk_DistribuicaoCurricularHasValue is XmlIgnore.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DistribuicaoCurricular)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_DistribuicaoCurricular, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_DistribuicaoCurricularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DistribuicaoCurricular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DistribuicaoCurricular)
				If Not value Then
					SetColumnValue(Columns.Fk_DistribuicaoCurricular, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_DistribuicaoCurricular, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Designacao")> _
		Public Property Designacao() As String
			Get
				' Plain string pass-through; no NULL mapping is applied.
				Return GetColumnValue(Of String)(Columns.Designacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Designacao, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_DominioMetaColumn() As TableSchema.TableColumn
			Get
				' Index 0 is the first column added, PK_DominioMeta.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DistribuicaoCurricularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DesignacaoColumn() As TableSchema.TableColumn
			Get
				' Index 3 is Designacao, the last of the four columns added.
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Database column names used by the properties and by LoadByParam. Pk_DominioMeta and
		''' Fk_DistribuicaoCurricular differ from their database names only in case.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Required because a Visual Basic Structure needs at least one instance member; only
			''' the shared strings are used.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_DominioMeta As String = "PK_DominioMeta"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared Fk_DistribuicaoCurricular As String = "FK_DistribuicaoCurricular"
			Public Shared Designacao As String = "Designacao"
		End Structure
#End Region
	End Class
End Namespace
