Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the ME_CargoSituacao_PD table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Me_CargoSituacao_Pd
		Inherits ActiveRecord(Of Me_CargoSituacao_Pd)

#Region ".ctors and Default Settings"
		''' <summary>
		''' SetSQLProps runs before InitSetDefaults because defaults are resolved against the
		''' schema's columns. MarkNew flags the instance as a new record, not one read from
		''' ME_CargoSituacao_PD.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False, neither SetDefaults nor ForceDefaults runs, so the
		''' record starts with no defaults. With True, ForceDefaults replaces the usual SetDefaults
		''' call.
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
		''' Loads the row whose PK_CargoSituacaoPD equals keyID, after the defaults are set. MarkNew
		''' is not called, so the load decides the record's state.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column; pass a name from the Columns structure, for example
		''' Columns.CodCargo, so it matches a ColumnName in the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' It is Shared so that it can run from the constructors and from the shared Schema
		''' property alike.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first read if BaseSchema is still Nothing, so shared callers like
		''' CreateQuery need no instance first.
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
		''' Skips all work once IsSchemaInitialized is true. Each column is added in a fixed order,
		''' from 0 PK_CargoSituacaoPD through 7 DeletedBY, and the typed column properties below
		''' index into exactly that order.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("ME_CargoSituacao_PD", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' This is the only primary key column. It is auto-incremented and not nullable,
				' while every other column here allows null.
				Dim colvarPk_CargoSituacaoPD As New TableSchema.TableColumn(schema)
				colvarPk_CargoSituacaoPD.ColumnName = "PK_CargoSituacaoPD"
				colvarPk_CargoSituacaoPD.DataType = DbType.Int32
				colvarPk_CargoSituacaoPD.MaxLength = 0
				colvarPk_CargoSituacaoPD.AutoIncrement = True
				colvarPk_CargoSituacaoPD.IsNullable = False
				colvarPk_CargoSituacaoPD.IsPrimaryKey = True
				colvarPk_CargoSituacaoPD.IsForeignKey = False
				colvarPk_CargoSituacaoPD.IsReadOnly = False
				schema.Columns.Add(colvarPk_CargoSituacaoPD)

				Dim colvarCodCargo As New TableSchema.TableColumn(schema)
				colvarCodCargo.ColumnName = "CodCargo"
				colvarCodCargo.DataType = DbType.Int32
				colvarCodCargo.MaxLength = 0
				colvarCodCargo.AutoIncrement = False
				colvarCodCargo.IsNullable = True
				colvarCodCargo.IsPrimaryKey = False
				colvarCodCargo.IsForeignKey = False
				colvarCodCargo.IsReadOnly = False
				schema.Columns.Add(colvarCodCargo)

				Dim colvarDesignacaoEscola As New TableSchema.TableColumn(schema)
				colvarDesignacaoEscola.ColumnName = "DesignacaoEscola"
				colvarDesignacaoEscola.DataType = DbType.String
				colvarDesignacaoEscola.MaxLength = 0
				colvarDesignacaoEscola.AutoIncrement = False
				colvarDesignacaoEscola.IsNullable = True
				colvarDesignacaoEscola.IsPrimaryKey = False
				colvarDesignacaoEscola.IsForeignKey = False
				colvarDesignacaoEscola.IsReadOnly = False
				schema.Columns.Add(colvarDesignacaoEscola)

				Dim colvarCargo_Situacao As New TableSchema.TableColumn(schema)
				colvarCargo_Situacao.ColumnName = "Cargo_Situacao"
				colvarCargo_Situacao.DataType = DbType.String
				colvarCargo_Situacao.MaxLength = 0
				colvarCargo_Situacao.AutoIncrement = False
				colvarCargo_Situacao.IsNullable = True
				colvarCargo_Situacao.IsPrimaryKey = False
				colvarCargo_Situacao.IsForeignKey = False
				colvarCargo_Situacao.IsReadOnly = False
				schema.Columns.Add(colvarCargo_Situacao)

				' This Boolean column is nullable, so RegistoManual and RegistoManualHasValue
				' together cover three states: null, False and True.
				Dim colvarRegistoManual As New TableSchema.TableColumn(schema)
				colvarRegistoManual.ColumnName = "RegistoManual"
				colvarRegistoManual.DataType = DbType.Boolean
				colvarRegistoManual.MaxLength = 0
				colvarRegistoManual.AutoIncrement = False
				colvarRegistoManual.IsNullable = True
				colvarRegistoManual.IsPrimaryKey = False
				colvarRegistoManual.IsForeignKey = False
				colvarRegistoManual.IsReadOnly = False
				schema.Columns.Add(colvarRegistoManual)

				' A nullable DateTime column; the DeletedON property maps a null here to 1 January
				' 1900 when reading.
				Dim colvarDeletedON As New TableSchema.TableColumn(schema)
				colvarDeletedON.ColumnName = "DeletedON"
				colvarDeletedON.DataType = DbType.DateTime
				colvarDeletedON.MaxLength = 0
				colvarDeletedON.AutoIncrement = False
				colvarDeletedON.IsNullable = True
				colvarDeletedON.IsPrimaryKey = False
				colvarDeletedON.IsForeignKey = False
				colvarDeletedON.IsReadOnly = False
				schema.Columns.Add(colvarDeletedON)

				Dim colvarECargo As New TableSchema.TableColumn(schema)
				colvarECargo.ColumnName = "ECargo"
				colvarECargo.DataType = DbType.String
				colvarECargo.MaxLength = 0
				colvarECargo.AutoIncrement = False
				colvarECargo.IsNullable = True
				colvarECargo.IsPrimaryKey = False
				colvarECargo.IsForeignKey = False
				colvarECargo.IsReadOnly = False
				schema.Columns.Add(colvarECargo)

				Dim colvarDeletedBY As New TableSchema.TableColumn(schema)
				colvarDeletedBY.ColumnName = "DeletedBY"
				colvarDeletedBY.DataType = DbType.String
				colvarDeletedBY.MaxLength = 0
				colvarDeletedBY.AutoIncrement = False
				colvarDeletedBY.IsNullable = True
				colvarDeletedBY.IsPrimaryKey = False
				colvarDeletedBY.IsForeignKey = False
				colvarDeletedBY.IsReadOnly = False
				schema.Columns.Add(colvarDeletedBY)

				' Saves the finished schema as BaseSchema and registers it with the
				' SubSonicProviderPessoal provider under "ME_CargoSituacao_PD".
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("ME_CargoSituacao_PD", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema so the schema is built before the Query is constructed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_CargoSituacaoPD")> _
		Public Property Pk_CargoSituacaoPD() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_CargoSituacaoPD)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_CargoSituacaoPD, value)
			End Set
		End Property

		<XmlAttribute("CodCargo")> _
		Public Property CodCargo() As Integer
			Get
				' Null reads as 0, so a stored 0 cannot be told apart from a missing value through
				' this property; use CodCargoHasValue for that.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CodCargo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CodCargo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CodCargoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CodCargo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores null. True on a null column stores 0. True on a column that already
				' holds a value changes nothing, so CodCargo 15 stays 15.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CodCargo)
				If Not value Then
					SetColumnValue(Columns.CodCargo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CodCargo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DesignacaoEscola")> _
		Public Property DesignacaoEscola() As String
			Get
				Return GetColumnValue(Of String)(Columns.DesignacaoEscola)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DesignacaoEscola, value)
			End Set
		End Property

		<XmlAttribute("Cargo_Situacao")> _
		Public Property Cargo_Situacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Cargo_Situacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Cargo_Situacao, value)
			End Set
		End Property

		<XmlAttribute("RegistoManual")> _
		Public Property RegistoManual() As Boolean
			Get
				' Null reads as False, the same as a stored False; RegistoManualHasValue tells the
				' two apart.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RegistoManual)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.RegistoManual, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property RegistoManualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.RegistoManual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores null. True on a null column stores False. True on a column that
				' already holds a value keeps it, so a stored True stays True.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RegistoManual)
				If Not value Then
					SetColumnValue(Columns.RegistoManual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RegistoManual, False)
				End If
			End Set
		End Property

		<XmlAttribute("DeletedON")> _
		Public Property DeletedON() As DateTime
			Get
				' When the column is null, this returns 1 January 1900 instead of a null, so
				' callers comparing dates see that date for missing values.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedON)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DeletedON, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DeletedONHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedON) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores null. True on a null column writes 1 January 1900, the same date
				' the getter reports for null. True on a column that already holds a date leaves
				' that date in place.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedON)
				If Not value Then
					SetColumnValue(Columns.DeletedON, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DeletedON, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("ECargo")> _
		Public Property ECargo() As String
			Get
				Return GetColumnValue(Of String)(Columns.ECargo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ECargo, value)
			End Set
		End Property

		<XmlAttribute("DeletedBY")> _
		Public Property DeletedBY() As String
			Get
				Return GetColumnValue(Of String)(Columns.DeletedBY)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DeletedBY, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is the first column added in GetTableSchema. Each typed column property here
		''' relies on that insertion order rather than looking up a name.
		''' </summary>
		Public Shared ReadOnly Property Pk_CargoSituacaoPDColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CodCargoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DesignacaoEscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Cargo_SituacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property RegistoManualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedONColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property ECargoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Index 7 is DeletedBY because it is the eighth and last column added.
		''' </summary>
		Public Shared ReadOnly Property DeletedBYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Each constant must match a ColumnName in GetTableSchema exactly. Pk_CargoSituacaoPD
		''' holds "PK_CargoSituacaoPD", with an upper-case PK, while its XML attribute name is
		''' "Pk_CargoSituacaoPD".
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_CargoSituacaoPD As String = "PK_CargoSituacaoPD"
			Public Shared CodCargo As String = "CodCargo"
			Public Shared DesignacaoEscola As String = "DesignacaoEscola"
			Public Shared Cargo_Situacao As String = "Cargo_Situacao"
			Public Shared RegistoManual As String = "RegistoManual"
			Public Shared DeletedON As String = "DeletedON"
			Public Shared ECargo As String = "ECargo"
			Public Shared DeletedBY As String = "DeletedBY"
		End Structure
#End Region
	End Class
End Namespace
