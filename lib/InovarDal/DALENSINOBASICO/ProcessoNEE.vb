Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_ProcessoNEE table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ProcessoNEE
		Inherits ActiveRecord(Of ProcessoNEE)

#Region ".ctors and Default Settings"
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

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

		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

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

		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_ProcessoNEE", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_ProcessoEE As New TableSchema.TableColumn(schema)
				colvarPk_ProcessoEE.ColumnName = "PK_ProcessoEE"
				colvarPk_ProcessoEE.DataType = DbType.Int32
				colvarPk_ProcessoEE.MaxLength = 0
				colvarPk_ProcessoEE.AutoIncrement = True
				colvarPk_ProcessoEE.IsNullable = False
				colvarPk_ProcessoEE.IsPrimaryKey = True
				colvarPk_ProcessoEE.IsForeignKey = False
				colvarPk_ProcessoEE.IsReadOnly = False
				schema.Columns.Add(colvarPk_ProcessoEE)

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

				Dim colvarDataFim As New TableSchema.TableColumn(schema)
				colvarDataFim.ColumnName = "DataFim"
				colvarDataFim.DataType = DbType.DateTime
				colvarDataFim.MaxLength = 0
				colvarDataFim.AutoIncrement = False
				colvarDataFim.IsNullable = True
				colvarDataFim.IsPrimaryKey = False
				colvarDataFim.IsForeignKey = False
				colvarDataFim.IsReadOnly = False
				schema.Columns.Add(colvarDataFim)

				Dim colvarDataHomologacao As New TableSchema.TableColumn(schema)
				colvarDataHomologacao.ColumnName = "DataHomologacao"
				colvarDataHomologacao.DataType = DbType.DateTime
				colvarDataHomologacao.MaxLength = 0
				colvarDataHomologacao.AutoIncrement = False
				colvarDataHomologacao.IsNullable = True
				colvarDataHomologacao.IsPrimaryKey = False
				colvarDataHomologacao.IsForeignKey = False
				colvarDataHomologacao.IsReadOnly = False
				schema.Columns.Add(colvarDataHomologacao)

				Dim colvarDataInicio As New TableSchema.TableColumn(schema)
				colvarDataInicio.ColumnName = "DataInicio"
				colvarDataInicio.DataType = DbType.DateTime
				colvarDataInicio.MaxLength = 0
				colvarDataInicio.AutoIncrement = False
				colvarDataInicio.IsNullable = True
				colvarDataInicio.IsPrimaryKey = False
				colvarDataInicio.IsForeignKey = False
				colvarDataInicio.IsReadOnly = False
				schema.Columns.Add(colvarDataInicio)

				Dim colvarDataNecessidadeConfirmada As New TableSchema.TableColumn(schema)
				colvarDataNecessidadeConfirmada.ColumnName = "DataNecessidadeConfirmada"
				colvarDataNecessidadeConfirmada.DataType = DbType.DateTime
				colvarDataNecessidadeConfirmada.MaxLength = 0
				colvarDataNecessidadeConfirmada.AutoIncrement = False
				colvarDataNecessidadeConfirmada.IsNullable = True
				colvarDataNecessidadeConfirmada.IsPrimaryKey = False
				colvarDataNecessidadeConfirmada.IsForeignKey = False
				colvarDataNecessidadeConfirmada.IsReadOnly = False
				schema.Columns.Add(colvarDataNecessidadeConfirmada)

				Dim colvarFkAluno As New TableSchema.TableColumn(schema)
				colvarFkAluno.ColumnName = "FkAluno"
				colvarFkAluno.DataType = DbType.Int32
				colvarFkAluno.MaxLength = 0
				colvarFkAluno.AutoIncrement = False
				colvarFkAluno.IsNullable = True
				colvarFkAluno.IsPrimaryKey = False
				colvarFkAluno.IsForeignKey = False
				colvarFkAluno.IsReadOnly = False
				schema.Columns.Add(colvarFkAluno)

				Dim colvarObseracoesAP As New TableSchema.TableColumn(schema)
				colvarObseracoesAP.ColumnName = "ObseracoesAP"
				colvarObseracoesAP.DataType = DbType.String
				colvarObseracoesAP.MaxLength = 0
				colvarObseracoesAP.AutoIncrement = False
				colvarObseracoesAP.IsNullable = True
				colvarObseracoesAP.IsPrimaryKey = False
				colvarObseracoesAP.IsForeignKey = False
				colvarObseracoesAP.IsReadOnly = False
				schema.Columns.Add(colvarObseracoesAP)

				Dim colvarObseracoesFA As New TableSchema.TableColumn(schema)
				colvarObseracoesFA.ColumnName = "ObseracoesFA"
				colvarObseracoesFA.DataType = DbType.String
				colvarObseracoesFA.MaxLength = 0
				colvarObseracoesFA.AutoIncrement = False
				colvarObseracoesFA.IsNullable = True
				colvarObseracoesFA.IsPrimaryKey = False
				colvarObseracoesFA.IsForeignKey = False
				colvarObseracoesFA.IsReadOnly = False
				schema.Columns.Add(colvarObseracoesFA)

				Dim colvarObseracoesFC As New TableSchema.TableColumn(schema)
				colvarObseracoesFC.ColumnName = "ObseracoesFC"
				colvarObseracoesFC.DataType = DbType.String
				colvarObseracoesFC.MaxLength = 0
				colvarObseracoesFC.AutoIncrement = False
				colvarObseracoesFC.IsNullable = True
				colvarObseracoesFC.IsPrimaryKey = False
				colvarObseracoesFC.IsForeignKey = False
				colvarObseracoesFC.IsReadOnly = False
				schema.Columns.Add(colvarObseracoesFC)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_ProcessoNEE", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ProcessoEE")> _
		Public Property Pk_ProcessoEE() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ProcessoEE)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ProcessoEE, value)
			End Set
		End Property

		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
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
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DataFim")> _
		Public Property DataFim() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFim)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataFim, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataFimHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFim) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFim)
				If Not value Then
					SetColumnValue(Columns.DataFim, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataFim, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("DataHomologacao")> _
		Public Property DataHomologacao() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataHomologacao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataHomologacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataHomologacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataHomologacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataHomologacao)
				If Not value Then
					SetColumnValue(Columns.DataHomologacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataHomologacao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("DataInicio")> _
		Public Property DataInicio() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataInicio)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataInicio, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataInicioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataInicio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataInicio)
				If Not value Then
					SetColumnValue(Columns.DataInicio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataInicio, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("DataNecessidadeConfirmada")> _
		Public Property DataNecessidadeConfirmada() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNecessidadeConfirmada)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataNecessidadeConfirmada, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataNecessidadeConfirmadaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNecessidadeConfirmada) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNecessidadeConfirmada)
				If Not value Then
					SetColumnValue(Columns.DataNecessidadeConfirmada, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataNecessidadeConfirmada, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("FkAluno")> _
		Public Property FkAluno() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FkAluno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.FkAluno, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FkAlunoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.FkAluno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FkAluno)
				If Not value Then
					SetColumnValue(Columns.FkAluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FkAluno, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ObseracoesAP")> _
		Public Property ObseracoesAP() As String
			Get
				Return GetColumnValue(Of String)(Columns.ObseracoesAP)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ObseracoesAP, value)
			End Set
		End Property

		<XmlAttribute("ObseracoesFA")> _
		Public Property ObseracoesFA() As String
			Get
				Return GetColumnValue(Of String)(Columns.ObseracoesFA)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ObseracoesFA, value)
			End Set
		End Property

		<XmlAttribute("ObseracoesFC")> _
		Public Property ObseracoesFC() As String
			Get
				Return GetColumnValue(Of String)(Columns.ObseracoesFC)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ObseracoesFC, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_ProcessoEEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DataFimColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DataHomologacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DataInicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property DataNecessidadeConfirmadaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property FkAlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property ObseracoesAPColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property ObseracoesFAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property ObseracoesFCColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_ProcessoEE As String = "PK_ProcessoEE"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared DataFim As String = "DataFim"
			Public Shared DataHomologacao As String = "DataHomologacao"
			Public Shared DataInicio As String = "DataInicio"
			Public Shared DataNecessidadeConfirmada As String = "DataNecessidadeConfirmada"
			Public Shared FkAluno As String = "FkAluno"
			Public Shared ObseracoesAP As String = "ObseracoesAP"
			Public Shared ObseracoesFA As String = "ObseracoesFA"
			Public Shared ObseracoesFC As String = "ObseracoesFC"
		End Structure
#End Region
	End Class
End Namespace
