Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_PortfolioAluno table.
	''' </summary>
	<Serializable()> _
	Public Partial Class PortfolioAluno
		Inherits ActiveRecord(Of PortfolioAluno)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Wraps one row of the M_PortfolioAluno table as a SubSonic ActiveRecord, with data going
		''' through the SubSonicProviderEnsinoBasico provider. The eight columns are a key, an
		''' AnoLectivo integer, a Data date, four integer references and a RegistoDeObservacoes
		''' text. Every constructor calls SetSQLProps first, which builds and registers the schema
		''' once, so the base class can find columns by name. Nullable integers and the date are
		''' exposed as plain values, with 0 or 1 January 1900 standing in for NULL. Matching
		''' HasValue properties report or change the NULL state and are left out of XML
		''' serialization. The typed column accessors index the schema by the order in which
		''' GetTableSchema adds the columns.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Leaves out SetDefaults. With True, ForceDefaults applies the database defaults; with
		''' False, no defaults are applied. MarkNew then flags the record for insertion on save.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared default step for the parameterless, key and column constructors; the Boolean
		''' constructor does not call it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the stored row whose PK_PortfolioAluno equals keyID. MarkNew is not called, so the
		''' record is handled as an existing row.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row by any column and value. The Columns strings are the names that match the
		''' registered schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared entry point used by every constructor and by Schema, so the schema is in place
		''' before any column is read or written.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazily builds the schema when BaseSchema is Nothing, so CreateQuery and the typed column
		''' accessors can be used without an instance.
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
			' Guards against building and registering the schema more than once.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_PortfolioAluno", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Add order fixes the positions: 0 PK_PortfolioAluno, 1 AnoLectivo, 2 Data, 3
				' FK_Aluno, 4 FK_Descritor, 5 FK_NivelDeEnsino, 6 FK_AnoEscolar, 7
				' RegistoDeObservacoes. The typed column accessors rely on these indices.
				Dim colvarPk_PortfolioAluno As New TableSchema.TableColumn(schema)
				colvarPk_PortfolioAluno.ColumnName = "PK_PortfolioAluno"
				colvarPk_PortfolioAluno.DataType = DbType.Int32
				colvarPk_PortfolioAluno.MaxLength = 0
				' An auto-increment primary key, so the database supplies the value when the row
				' is inserted.
				colvarPk_PortfolioAluno.AutoIncrement = True
				colvarPk_PortfolioAluno.IsNullable = False
				colvarPk_PortfolioAluno.IsPrimaryKey = True
				colvarPk_PortfolioAluno.IsForeignKey = False
				colvarPk_PortfolioAluno.IsReadOnly = False
				schema.Columns.Add(colvarPk_PortfolioAluno)

				' AnoLectivo is a nullable Int32. Its property maps NULL to 0, the same as the
				' foreign key columns.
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

				' Data is the table's only DateTime column, and NULL is read back through its
				' property as 1 January 1900.
				Dim colvarData As New TableSchema.TableColumn(schema)
				colvarData.ColumnName = "Data"
				colvarData.DataType = DbType.DateTime
				colvarData.MaxLength = 0
				colvarData.AutoIncrement = False
				colvarData.IsNullable = True
				colvarData.IsPrimaryKey = False
				colvarData.IsForeignKey = False
				colvarData.IsReadOnly = False
				schema.Columns.Add(colvarData)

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

				Dim colvarFk_Descritor As New TableSchema.TableColumn(schema)
				colvarFk_Descritor.ColumnName = "FK_Descritor"
				colvarFk_Descritor.DataType = DbType.Int32
				colvarFk_Descritor.MaxLength = 0
				colvarFk_Descritor.AutoIncrement = False
				colvarFk_Descritor.IsNullable = True
				colvarFk_Descritor.IsPrimaryKey = False
				colvarFk_Descritor.IsForeignKey = False
				colvarFk_Descritor.IsReadOnly = False
				schema.Columns.Add(colvarFk_Descritor)

				Dim colvarFk_NivelDeEnsino As New TableSchema.TableColumn(schema)
				colvarFk_NivelDeEnsino.ColumnName = "FK_NivelDeEnsino"
				colvarFk_NivelDeEnsino.DataType = DbType.Int32
				colvarFk_NivelDeEnsino.MaxLength = 0
				colvarFk_NivelDeEnsino.AutoIncrement = False
				colvarFk_NivelDeEnsino.IsNullable = True
				colvarFk_NivelDeEnsino.IsPrimaryKey = False
				colvarFk_NivelDeEnsino.IsForeignKey = False
				colvarFk_NivelDeEnsino.IsReadOnly = False
				schema.Columns.Add(colvarFk_NivelDeEnsino)

				Dim colvarFk_AnoEscolar As New TableSchema.TableColumn(schema)
				colvarFk_AnoEscolar.ColumnName = "FK_AnoEscolar"
				colvarFk_AnoEscolar.DataType = DbType.Int32
				colvarFk_AnoEscolar.MaxLength = 0
				colvarFk_AnoEscolar.AutoIncrement = False
				colvarFk_AnoEscolar.IsNullable = True
				colvarFk_AnoEscolar.IsPrimaryKey = False
				colvarFk_AnoEscolar.IsForeignKey = False
				colvarFk_AnoEscolar.IsReadOnly = False
				schema.Columns.Add(colvarFk_AnoEscolar)

				' The only text column. It has no nullable wrapper or HasValue partner in the
				' properties below.
				Dim colvarRegistoDeObservacoes As New TableSchema.TableColumn(schema)
				colvarRegistoDeObservacoes.ColumnName = "RegistoDeObservacoes"
				colvarRegistoDeObservacoes.DataType = DbType.String
				colvarRegistoDeObservacoes.MaxLength = 0
				colvarRegistoDeObservacoes.AutoIncrement = False
				colvarRegistoDeObservacoes.IsNullable = True
				colvarRegistoDeObservacoes.IsPrimaryKey = False
				colvarRegistoDeObservacoes.IsForeignKey = False
				colvarRegistoDeObservacoes.IsReadOnly = False
				schema.Columns.Add(colvarRegistoDeObservacoes)

				' Hands the finished schema to the base class and registers it with the provider
				' under M_PortfolioAluno, so that queries through that provider find this table.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_PortfolioAluno", schema)
			End If
		End Sub

		''' <summary>
		''' A query built here uses Schema, which builds the schema first if no record has yet been
		''' constructed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_PortfolioAluno")> _
		Public Property Pk_PortfolioAluno() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_PortfolioAluno)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_PortfolioAluno, value)
			End Set
		End Property

		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				' NULL reads as 0, so a stored 0 cannot be told from NULL here; AnoLectivoHasValue
				' makes that distinction.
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
				' False writes NULL. True writes 0 only when the column is NULL, so an existing
				' year such as 2015 is kept.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Data")> _
		Public Property Data() As DateTime
			Get
				' NULL reads as New DateTime(1900, 1, 1). A stored 1 January 1900 gives the same
				' value, so DataHasValue is the only way to tell them apart.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Data, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Switching the flag on for a NULL column stores 1 January 1900. Switching it on
				' for a column holding, say, 10 October keeps that date, and switching it off
				' clears the date to NULL.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If Not value Then
					SetColumnValue(Columns.Data, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Data, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
				' A NULL FK_Aluno reads as 0, and since Fk_AlunoHasValue is XmlIgnore, it is
				' serialized as the attribute value 0.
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
				' Turning the flag on never replaces an existing FK_Aluno value. Only a NULL
				' column becomes 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If Not value Then
					SetColumnValue(Columns.Fk_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Aluno, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Descritor")> _
		Public Property Fk_Descritor() As Integer
			Get
				' The NULL-to-0 rule applies here too; Fk_DescritorHasValue shows whether 0 stands
				' for NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Descritor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Descritor, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_DescritorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Descritor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Descritor)
				If Not value Then
					SetColumnValue(Columns.Fk_Descritor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Descritor, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_NivelDeEnsino")> _
		Public Property Fk_NivelDeEnsino() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelDeEnsino)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_NivelDeEnsino, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_NivelDeEnsinoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelDeEnsino) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to NULL; True on a NULL column stores 0 and otherwise
				' leaves the current value, such as 3, unchanged.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelDeEnsino)
				If Not value Then
					SetColumnValue(Columns.Fk_NivelDeEnsino, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_NivelDeEnsino, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_AnoEscolar")> _
		Public Property Fk_AnoEscolar() As Integer
			Get
				' Reads FK_AnoEscolar as a nullable integer and returns 0 when it is NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoEscolar)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_AnoEscolar, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_AnoEscolarHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoEscolar) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoEscolar)
				If Not value Then
					SetColumnValue(Columns.Fk_AnoEscolar, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_AnoEscolar, 0)
				End If
			End Set
		End Property

		<XmlAttribute("RegistoDeObservacoes")> _
		Public Property RegistoDeObservacoes() As String
			Get
				' Returns the column value as String with no substitute applied, unlike the
				' integer and date properties above.
				Return GetColumnValue(Of String)(Columns.RegistoDeObservacoes)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.RegistoDeObservacoes, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Indices 0 to 7 here mirror the Add order in GetTableSchema. Moving a column there
		''' changes which one each accessor returns.
		''' </summary>
		Public Shared ReadOnly Property Pk_PortfolioAlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DataColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DescritorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_NivelDeEnsinoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AnoEscolarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property RegistoDeObservacoesColumn() As TableSchema.TableColumn
			Get
				' Index 7 is the last column added, RegistoDeObservacoes.
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must contain at least one instance member. This field meets
			''' that rule while the names below are Shared.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' Each string is the key passed to GetColumnValue and SetColumnValue, and must match
			''' the ColumnName in GetTableSchema, so a rename here must also be made there.
			''' </summary>
			Public Shared Pk_PortfolioAluno As String = "PK_PortfolioAluno"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared Data As String = "Data"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_Descritor As String = "FK_Descritor"
			Public Shared Fk_NivelDeEnsino As String = "FK_NivelDeEnsino"
			Public Shared Fk_AnoEscolar As String = "FK_AnoEscolar"
			Public Shared RegistoDeObservacoes As String = "RegistoDeObservacoes"
		End Structure
#End Region
	End Class
End Namespace
