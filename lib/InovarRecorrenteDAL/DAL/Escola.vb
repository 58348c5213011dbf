Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_Escola table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Escola
		Inherits ActiveRecord(Of Escola)

#Region ".ctors and Default Settings"
		''' <summary>
		''' The schema must exist before defaults are applied, which is why SetSQLProps comes first;
		''' MarkNew then marks the instance as not yet stored.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls InitSetDefaults.
		''' ForceDefaults is applied only when the flag is True; with False the new record gets no
		''' defaults.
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
		''' Reads a row by primary key. MarkNew is not called, leaving the record's new-or-loaded
		''' state to LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Looks a row up by a single column. Pass a name from the Columns structure, e.g.
		''' Columns.CodigoEscola with a value such as 101.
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
				' Lazy initialization: shared members such as CreateQuery and the typed columns
				' can reach a built schema even if no instance has been created.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' Guarded so the column list is assembled only while the schema is not yet
			' initialized; every constructor passes through here.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_Escola", TableType.Table, DataService.GetInstance("SubSonicProviderInovarRecorrente"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The order of the Add calls fixes the column positions 0, 1 and 2 that the typed
				' column properties rely on.
				Dim colvarPk_Escola As New TableSchema.TableColumn(schema)
				colvarPk_Escola.ColumnName = "PK_Escola"
				colvarPk_Escola.DataType = DbType.Int32
				colvarPk_Escola.MaxLength = 0
				colvarPk_Escola.AutoIncrement = True
				colvarPk_Escola.IsNullable = False
				colvarPk_Escola.IsPrimaryKey = True
				colvarPk_Escola.IsForeignKey = False
				colvarPk_Escola.IsReadOnly = False
				schema.Columns.Add(colvarPk_Escola)

				Dim colvarCodigoEscola As New TableSchema.TableColumn(schema)
				colvarCodigoEscola.ColumnName = "CodigoEscola"
				colvarCodigoEscola.DataType = DbType.Int32
				colvarCodigoEscola.MaxLength = 0
				colvarCodigoEscola.AutoIncrement = False
				colvarCodigoEscola.IsNullable = True
				colvarCodigoEscola.IsPrimaryKey = False
				colvarCodigoEscola.IsForeignKey = False
				colvarCodigoEscola.IsReadOnly = False
				schema.Columns.Add(colvarCodigoEscola)

				Dim colvarNomeImpressao As New TableSchema.TableColumn(schema)
				colvarNomeImpressao.ColumnName = "NomeImpressao"
				colvarNomeImpressao.DataType = DbType.String
				colvarNomeImpressao.MaxLength = 0
				colvarNomeImpressao.AutoIncrement = False
				colvarNomeImpressao.IsNullable = True
				colvarNomeImpressao.IsPrimaryKey = False
				colvarNomeImpressao.IsForeignKey = False
				colvarNomeImpressao.IsReadOnly = False
				schema.Columns.Add(colvarNomeImpressao)

				' BaseSchema is set so Schema returns it, and the same object is registered with
				' the named provider under "D_Escola"; that provider name must match the
				' configured one.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderInovarRecorrente").AddSchema("D_Escola", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Escola")> _
		Public Property Pk_Escola() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Escola)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Escola, value)
			End Set
		End Property

		<XmlAttribute("CodigoEscola")> _
		Public Property CodigoEscola() As Integer
			Get
				' A NULL code is returned as 0, so 0 is ambiguous here; check CodigoEscolaHasValue
				' when the difference matters.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CodigoEscola)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CodigoEscola, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this derived flag out of XML; only the CodigoEscola attribute is
		''' serialized.
		''' </summary>
		<XmlIgnore()> _
		Public Property CodigoEscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CodigoEscola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CodigoEscola)
				' Setting False stores NULL. Setting True writes 0 only if the column is NULL, so
				' an existing code like 42 stays 42.
				If Not value Then
					SetColumnValue(Columns.CodigoEscola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CodigoEscola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NomeImpressao")> _
		Public Property NomeImpressao() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeImpressao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeImpressao, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Reads column 0 of the schema; going through Schema builds the schema first if it is
		''' missing.
		''' </summary>
		Public Shared ReadOnly Property Pk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoEscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property NomeImpressaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Keys for GetColumnValue and SetColumnValue, spelled as the ColumnName values in
		''' GetTableSchema; note "PK_Escola" against the property name Pk_Escola.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Escola As String = "PK_Escola"
			Public Shared CodigoEscola As String = "CodigoEscola"
			Public Shared NomeImpressao As String = "NomeImpressao"
		End Structure
#End Region
	End Class
End Namespace
