Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_RegistoDisciplinar table.
	''' </summary>
	<Serializable()> _
	Public Partial Class RegistoDisciplinar
		Inherits ActiveRecord(Of RegistoDisciplinar)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record. The schema comes first so SetDefaults can see the fifteen
		''' columns, and MarkNew comes last so that saving inserts a new M_RegistoDisciplinar row
		''' instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Passing False skips defaults entirely, since SetDefaults is not called on this path. A
		''' record made with New(False) can therefore differ from one made with New() before any
		''' property is set.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared by the blank and loading constructors so that they all start from the same
		''' defaults before MarkNew or a load.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads by PK_RegistoDisciplinar. The defaults set just before are overwritten only for
		''' columns the load fills.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should come from Columns, for example Columns.Fk_Aluno, which is "FK_Aluno".
		''' A name that matches no ColumnName in GetTableSchema has no column definition behind it.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Single entry point used by all four constructors and by Schema, so the
		''' M_RegistoDisciplinar schema is in place before any column access.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily when BaseSchema is Nothing, so the shared CreateQuery and
		''' column accessors can run without an instance.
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
		''' Builds fifteen column definitions for M_RegistoDisciplinar under dbo, only when
		''' IsSchemaInitialized is False. The Add order gives indexes 0 to 14, which the typed
		''' column accessors use directly; adding a column anywhere but at the end shifts every
		''' later index.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_RegistoDisciplinar", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_RegistoDisciplinar As New TableSchema.TableColumn(schema)
				colvarPk_RegistoDisciplinar.ColumnName = "PK_RegistoDisciplinar"
				colvarPk_RegistoDisciplinar.DataType = DbType.Int32
				colvarPk_RegistoDisciplinar.MaxLength = 0
				' The auto-increment key is the only non-nullable column; all fourteen others
				' accept null.
				colvarPk_RegistoDisciplinar.AutoIncrement = True
				colvarPk_RegistoDisciplinar.IsNullable = False
				colvarPk_RegistoDisciplinar.IsPrimaryKey = True
				colvarPk_RegistoDisciplinar.IsForeignKey = False
				colvarPk_RegistoDisciplinar.IsReadOnly = False
				schema.Columns.Add(colvarPk_RegistoDisciplinar)

				' AnoLetivo and AplicacaoOrigem are plain Int32 columns with no foreign key link,
				' unlike the FK_ columns further down.
				Dim colvarAnoLetivo As New TableSchema.TableColumn(schema)
				colvarAnoLetivo.ColumnName = "AnoLetivo"
				colvarAnoLetivo.DataType = DbType.Int32
				colvarAnoLetivo.MaxLength = 0
				colvarAnoLetivo.AutoIncrement = False
				colvarAnoLetivo.IsNullable = True
				colvarAnoLetivo.IsPrimaryKey = False
				colvarAnoLetivo.IsForeignKey = False
				colvarAnoLetivo.IsReadOnly = False
				schema.Columns.Add(colvarAnoLetivo)

				Dim colvarAplicacaoOrigem As New TableSchema.TableColumn(schema)
				colvarAplicacaoOrigem.ColumnName = "AplicacaoOrigem"
				colvarAplicacaoOrigem.DataType = DbType.Int32
				colvarAplicacaoOrigem.MaxLength = 0
				colvarAplicacaoOrigem.AutoIncrement = False
				colvarAplicacaoOrigem.IsNullable = True
				colvarAplicacaoOrigem.IsPrimaryKey = False
				colvarAplicacaoOrigem.IsForeignKey = False
				colvarAplicacaoOrigem.IsReadOnly = False
				schema.Columns.Add(colvarAplicacaoOrigem)

				' DataOcorrencia, DataPena and ModifiedOn are the three DateTime columns. Each
				' gets a property that substitutes 1 January 1900 for null, plus a matching
				' HasValue flag.
				Dim colvarDataOcorrencia As New TableSchema.TableColumn(schema)
				colvarDataOcorrencia.ColumnName = "DataOcorrencia"
				colvarDataOcorrencia.DataType = DbType.DateTime
				colvarDataOcorrencia.MaxLength = 0
				colvarDataOcorrencia.AutoIncrement = False
				colvarDataOcorrencia.IsNullable = True
				colvarDataOcorrencia.IsPrimaryKey = False
				colvarDataOcorrencia.IsForeignKey = False
				colvarDataOcorrencia.IsReadOnly = False
				schema.Columns.Add(colvarDataOcorrencia)

				Dim colvarDataPena As New TableSchema.TableColumn(schema)
				colvarDataPena.ColumnName = "DataPena"
				colvarDataPena.DataType = DbType.DateTime
				colvarDataPena.MaxLength = 0
				colvarDataPena.AutoIncrement = False
				colvarDataPena.IsNullable = True
				colvarDataPena.IsPrimaryKey = False
				colvarDataPena.IsForeignKey = False
				colvarDataPena.IsReadOnly = False
				schema.Columns.Add(colvarDataPena)

				' The six FK_ columns each name their target table through ForeignKeyTableName:
				' D_Aluno, D_Matricula, D_MotivoDisciplinar, D_PenaDisciplinar, D_Relator and
				' D_Turma.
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

				Dim colvarFk_Matricula As New TableSchema.TableColumn(schema)
				colvarFk_Matricula.ColumnName = "FK_Matricula"
				colvarFk_Matricula.DataType = DbType.Int32
				colvarFk_Matricula.MaxLength = 0
				colvarFk_Matricula.AutoIncrement = False
				colvarFk_Matricula.IsNullable = True
				colvarFk_Matricula.IsPrimaryKey = False
				colvarFk_Matricula.IsForeignKey = True
				colvarFk_Matricula.IsReadOnly = False
				colvarFk_Matricula.ForeignKeyTableName = "D_Matricula"
				schema.Columns.Add(colvarFk_Matricula)

				Dim colvarFk_MotivoDisciplinar As New TableSchema.TableColumn(schema)
				colvarFk_MotivoDisciplinar.ColumnName = "FK_MotivoDisciplinar"
				colvarFk_MotivoDisciplinar.DataType = DbType.Int32
				colvarFk_MotivoDisciplinar.MaxLength = 0
				colvarFk_MotivoDisciplinar.AutoIncrement = False
				colvarFk_MotivoDisciplinar.IsNullable = True
				colvarFk_MotivoDisciplinar.IsPrimaryKey = False
				colvarFk_MotivoDisciplinar.IsForeignKey = True
				colvarFk_MotivoDisciplinar.IsReadOnly = False
				colvarFk_MotivoDisciplinar.ForeignKeyTableName = "D_MotivoDisciplinar"
				schema.Columns.Add(colvarFk_MotivoDisciplinar)

				Dim colvarFk_PenaDisciplinar As New TableSchema.TableColumn(schema)
				colvarFk_PenaDisciplinar.ColumnName = "FK_PenaDisciplinar"
				colvarFk_PenaDisciplinar.DataType = DbType.Int32
				colvarFk_PenaDisciplinar.MaxLength = 0
				colvarFk_PenaDisciplinar.AutoIncrement = False
				colvarFk_PenaDisciplinar.IsNullable = True
				colvarFk_PenaDisciplinar.IsPrimaryKey = False
				colvarFk_PenaDisciplinar.IsForeignKey = True
				colvarFk_PenaDisciplinar.IsReadOnly = False
				colvarFk_PenaDisciplinar.ForeignKeyTableName = "D_PenaDisciplinar"
				schema.Columns.Add(colvarFk_PenaDisciplinar)

				Dim colvarFk_Relator As New TableSchema.TableColumn(schema)
				colvarFk_Relator.ColumnName = "FK_Relator"
				colvarFk_Relator.DataType = DbType.Int32
				colvarFk_Relator.MaxLength = 0
				colvarFk_Relator.AutoIncrement = False
				colvarFk_Relator.IsNullable = True
				colvarFk_Relator.IsPrimaryKey = False
				colvarFk_Relator.IsForeignKey = True
				colvarFk_Relator.IsReadOnly = False
				colvarFk_Relator.ForeignKeyTableName = "D_Relator"
				schema.Columns.Add(colvarFk_Relator)

				Dim colvarFk_Turma As New TableSchema.TableColumn(schema)
				colvarFk_Turma.ColumnName = "FK_Turma"
				colvarFk_Turma.DataType = DbType.Int32
				colvarFk_Turma.MaxLength = 0
				colvarFk_Turma.AutoIncrement = False
				colvarFk_Turma.IsNullable = True
				colvarFk_Turma.IsPrimaryKey = False
				colvarFk_Turma.IsForeignKey = True
				colvarFk_Turma.IsReadOnly = False
				colvarFk_Turma.ForeignKeyTableName = "D_Turma"
				schema.Columns.Add(colvarFk_Turma)

				Dim colvarModifiedOn As New TableSchema.TableColumn(schema)
				colvarModifiedOn.ColumnName = "ModifiedOn"
				colvarModifiedOn.DataType = DbType.DateTime
				colvarModifiedOn.MaxLength = 0
				colvarModifiedOn.AutoIncrement = False
				colvarModifiedOn.IsNullable = True
				colvarModifiedOn.IsPrimaryKey = False
				colvarModifiedOn.IsForeignKey = False
				colvarModifiedOn.IsReadOnly = False
				schema.Columns.Add(colvarModifiedOn)

				' NumProcessoDisciplinar, Observacoes and ObservacoesMedidas are the string
				' columns. Their properties have no HasValue flag and substitute nothing for null.
				Dim colvarNumProcessoDisciplinar As New TableSchema.TableColumn(schema)
				colvarNumProcessoDisciplinar.ColumnName = "NumProcessoDisciplinar"
				colvarNumProcessoDisciplinar.DataType = DbType.String
				colvarNumProcessoDisciplinar.MaxLength = 0
				colvarNumProcessoDisciplinar.AutoIncrement = False
				colvarNumProcessoDisciplinar.IsNullable = True
				colvarNumProcessoDisciplinar.IsPrimaryKey = False
				colvarNumProcessoDisciplinar.IsForeignKey = False
				colvarNumProcessoDisciplinar.IsReadOnly = False
				schema.Columns.Add(colvarNumProcessoDisciplinar)

				Dim colvarObservacoes As New TableSchema.TableColumn(schema)
				colvarObservacoes.ColumnName = "Observacoes"
				colvarObservacoes.DataType = DbType.String
				colvarObservacoes.MaxLength = 0
				colvarObservacoes.AutoIncrement = False
				colvarObservacoes.IsNullable = True
				colvarObservacoes.IsPrimaryKey = False
				colvarObservacoes.IsForeignKey = False
				colvarObservacoes.IsReadOnly = False
				schema.Columns.Add(colvarObservacoes)

				Dim colvarObservacoesMedidas As New TableSchema.TableColumn(schema)
				colvarObservacoesMedidas.ColumnName = "ObservacoesMedidas"
				colvarObservacoesMedidas.DataType = DbType.String
				colvarObservacoesMedidas.MaxLength = 0
				colvarObservacoesMedidas.AutoIncrement = False
				colvarObservacoesMedidas.IsNullable = True
				colvarObservacoesMedidas.IsPrimaryKey = False
				colvarObservacoesMedidas.IsForeignKey = False
				colvarObservacoesMedidas.IsReadOnly = False
				schema.Columns.Add(colvarObservacoesMedidas)

				' Stores the schema as BaseSchema and registers it with the provider under the
				' table name. Later lookups of M_RegistoDisciplinar on
				' SubSonicProviderIdentificacao get this definition.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("M_RegistoDisciplinar", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query over this table, built on the lazily initialized Schema.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_RegistoDisciplinar")> _
		Public Property Pk_RegistoDisciplinar() As Integer
			Get
				' Read as a plain Integer because the key column cannot be null.
				Return GetColumnValue(Of Integer)(Columns.Pk_RegistoDisciplinar)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_RegistoDisciplinar, value)
			End Set
		End Property

		<XmlAttribute("AnoLetivo")> _
		Public Property AnoLetivo() As Integer
			Get
				' A null AnoLetivo reads as 0, so a missing year and a stored 0 look the same;
				' AnoLetivoHasValue separates them.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLetivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoLetivo, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps the HasValue flags out of the XML. Only the value properties are
		''' serialized, so a null integer column is written as 0 and a null date as 1900-01-01.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoLetivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLetivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Worked case: on a null column, AnoLetivo reads 0 and AnoLetivoHasValue reads
				' False. Setting the flag to True stores 0, after which AnoLetivo still reads 0
				' but the flag reads True. Setting it to False stores null again. True never
				' overwrites a year already stored.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLetivo)
				If Not value Then
					SetColumnValue(Columns.AnoLetivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLetivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("AplicacaoOrigem")> _
		Public Property AplicacaoOrigem() As Integer
			Get
				' Same null-to-0 mapping as AnoLetivo, for AplicacaoOrigem.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AplicacaoOrigem)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AplicacaoOrigem, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AplicacaoOrigemHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AplicacaoOrigem) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears AplicacaoOrigem to null. True writes 0 only when the column is
				' empty and otherwise leaves the stored number alone.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AplicacaoOrigem)
				If Not value Then
					SetColumnValue(Columns.AplicacaoOrigem, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AplicacaoOrigem, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DataOcorrencia")> _
		Public Property DataOcorrencia() As DateTime
			Get
				' A null DataOcorrencia comes back as 1 January 1900, never Nothing. Test
				' DataOcorrenciaHasValue rather than comparing with that date, because a real
				' stored 1900-01-01 reads identically.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataOcorrencia)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataOcorrencia, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataOcorrenciaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataOcorrencia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' True on a null DataOcorrencia stores 1900-01-01 as a real value, so after saving
				' the column holds that date rather than null. True on a filled column changes
				' nothing.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataOcorrencia)
				If Not value Then
					SetColumnValue(Columns.DataOcorrencia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataOcorrencia, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("DataPena")> _
		Public Property DataPena() As DateTime
			Get
				' DataPena follows the same rule: null reads as 1 January 1900.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataPena)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataPena, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataPenaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataPena) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Clearing DataPena needs DataPenaHasValue = False. Assigning any DateTime through
				' DataPena always stores a value, because DateTime cannot carry null.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataPena)
				If Not value Then
					SetColumnValue(Columns.DataPena, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataPena, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
				' The remaining foreign keys, from Fk_Aluno through Fk_Turma, all read null as 0.
				' A 0 here does not show whether the row points at a record with key 0 or at none.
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
				' False stores null in FK_Aluno. True stores 0 only when FK_Aluno is empty,
				' leaving any existing key in place.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If Not value Then
					SetColumnValue(Columns.Fk_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Aluno, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Matricula")> _
		Public Property Fk_Matricula() As Integer
			Get
				' Null FK_Matricula reads as 0; Fk_MatriculaHasValue tells a real 0 from null.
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
				' Clearing this link to null is possible only through this flag. Fk_Matricula
				' takes a plain Integer, so assigning there always writes a number.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula)
				If Not value Then
					SetColumnValue(Columns.Fk_Matricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Matricula, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_MotivoDisciplinar")> _
		Public Property Fk_MotivoDisciplinar() As Integer
			Get
				' Null FK_MotivoDisciplinar reads as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MotivoDisciplinar)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MotivoDisciplinar, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_MotivoDisciplinarHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MotivoDisciplinar) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' True fills 0 only into an empty FK_MotivoDisciplinar; False always empties it.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MotivoDisciplinar)
				If Not value Then
					SetColumnValue(Columns.Fk_MotivoDisciplinar, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MotivoDisciplinar, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_PenaDisciplinar")> _
		Public Property Fk_PenaDisciplinar() As Integer
			Get
				' Null FK_PenaDisciplinar reads as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PenaDisciplinar)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_PenaDisciplinar, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_PenaDisciplinarHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PenaDisciplinar) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same toggle rule as the other foreign keys, applied to FK_PenaDisciplinar.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PenaDisciplinar)
				If Not value Then
					SetColumnValue(Columns.Fk_PenaDisciplinar, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_PenaDisciplinar, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Relator")> _
		Public Property Fk_Relator() As Integer
			Get
				' Null FK_Relator reads as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Relator)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Relator, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_RelatorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Relator) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears FK_Relator; True writes 0 only when it is currently null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Relator)
				If Not value Then
					SetColumnValue(Columns.Fk_Relator, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Relator, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Turma")> _
		Public Property Fk_Turma() As Integer
			Get
				' Null FK_Turma reads as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Turma, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Example: a saved row with FK_Turma empty reads Fk_Turma 0. Setting
				' Fk_TurmaHasValue to True and saving stores 0 in the column instead of null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If Not value Then
					SetColumnValue(Columns.Fk_Turma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Turma, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
				' ModifiedOn is an ordinary nullable date here. Nothing in these accessors stamps
				' it, and a null value reads as 1 January 1900.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.ModifiedOn, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ModifiedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False empties ModifiedOn. True inserts the 1900 date only when it is null.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If Not value Then
					SetColumnValue(Columns.ModifiedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("NumProcessoDisciplinar")> _
		Public Property NumProcessoDisciplinar() As String
			Get
				' String properties pass the column value straight through, with no substitute for
				' null and no HasValue flag.
				Return GetColumnValue(Of String)(Columns.NumProcessoDisciplinar)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NumProcessoDisciplinar, value)
			End Set
		End Property

		<XmlAttribute("Observacoes")> _
		Public Property Observacoes() As String
			Get
				Return GetColumnValue(Of String)(Columns.Observacoes)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Observacoes, value)
			End Set
		End Property

		<XmlAttribute("ObservacoesMedidas")> _
		Public Property ObservacoesMedidas() As String
			Get
				Return GetColumnValue(Of String)(Columns.ObservacoesMedidas)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ObservacoesMedidas, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is the key, the first column added in GetTableSchema. The indexes below follow
		''' the same Add order.
		''' </summary>
		Public Shared ReadOnly Property Pk_RegistoDisciplinarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLetivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AplicacaoOrigemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DataOcorrenciaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DataPenaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Index 7 is FK_MotivoDisciplinar, the eighth Add. Inserting a column earlier in
		''' GetTableSchema would make this return a different column.
		''' </summary>
		Public Shared ReadOnly Property Fk_MotivoDisciplinarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_PenaDisciplinarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_RelatorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				' Fk_TurmaColumn returns index 10, the eleventh Add, FK_Turma.
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property NumProcessoDisciplinarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property ObservacoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property ObservacoesMedidasColumn() As TableSchema.TableColumn
			Get
				' Index 14 is the last column added, ObservacoesMedidas. A new column appended in
				' GetTableSchema would take index 15.
				Return Schema.Columns(14)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column names used by every property getter and setter. Each string must match
		''' a ColumnName in GetTableSchema exactly, for example "FK_Relator" for the property
		''' Fk_Relator, or GetColumnValue and SetColumnValue get a name with no column definition
		''' behind it.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_RegistoDisciplinar As String = "PK_RegistoDisciplinar"
			Public Shared AnoLetivo As String = "AnoLetivo"
			Public Shared AplicacaoOrigem As String = "AplicacaoOrigem"
			Public Shared DataOcorrencia As String = "DataOcorrencia"
			Public Shared DataPena As String = "DataPena"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_Matricula As String = "FK_Matricula"
			Public Shared Fk_MotivoDisciplinar As String = "FK_MotivoDisciplinar"
			Public Shared Fk_PenaDisciplinar As String = "FK_PenaDisciplinar"
			Public Shared Fk_Relator As String = "FK_Relator"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared ModifiedOn As String = "ModifiedOn"
			Public Shared NumProcessoDisciplinar As String = "NumProcessoDisciplinar"
			Public Shared Observacoes As String = "Observacoes"
			Public Shared ObservacoesMedidas As String = "ObservacoesMedidas"
		End Structure
#End Region
	End Class
End Namespace
