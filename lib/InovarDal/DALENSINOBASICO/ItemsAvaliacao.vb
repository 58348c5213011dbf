Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_ItemsAvaliacao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ItemsAvaliacao
		Inherits ActiveRecord(Of ItemsAvaliacao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record meant for inserting. The schema is registered first because
		''' SetDefaults and every later column read or write look the columns up in it. Defaults are
		''' applied next, and MarkNew flags the record as new so that saving it inserts a row rather
		''' than updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults. With
		''' useDatabaseDefaults False the record gets no defaulting step at all; with True only
		''' ForceDefaults runs before MarkNew.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wrapper so each loading constructor applies SetDefaults the same way before its load
		''' step fills in the columns.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_ItemAvaliacao equals keyID. MarkNew is not called here, so
		''' whether the record counts as new or loaded is left to LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName must be a database column name, such as a string from the Columns structure
		''' below, for example Columns.Sigla.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared, so the schema is built once for the type rather than once per instance. Each
		''' constructor calls it before touching any column.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily when BaseSchema is still Nothing. This lets CreateQuery and the
		''' typed column accessors work before any record has been constructed.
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
		''' The body runs only while IsSchemaInitialized is False, so repeated constructor calls
		''' reuse the schema already built. The Add order below fixes the positions the typed column
		''' accessors read: PK_ItemAvaliacao is index 0 and Texto is index 5.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' This provider name must match a configured SubSonic provider, and it must match
				' the name used again when the schema is registered at the end.
				Dim schema As New TableSchema.Table("M_ItemsAvaliacao", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_ItemAvaliacao As New TableSchema.TableColumn(schema)
				colvarPk_ItemAvaliacao.ColumnName = "PK_ItemAvaliacao"
				colvarPk_ItemAvaliacao.DataType = DbType.Int32
				colvarPk_ItemAvaliacao.MaxLength = 0
				' The key is the only column here that is flagged not nullable, and it is flagged
				' AutoIncrement.
				colvarPk_ItemAvaliacao.AutoIncrement = True
				colvarPk_ItemAvaliacao.IsNullable = False
				colvarPk_ItemAvaliacao.IsPrimaryKey = True
				colvarPk_ItemAvaliacao.IsForeignKey = False
				colvarPk_ItemAvaliacao.IsReadOnly = False
				schema.Columns.Add(colvarPk_ItemAvaliacao)

				Dim colvarFk_Avaliacao As New TableSchema.TableColumn(schema)
				colvarFk_Avaliacao.ColumnName = "FK_Avaliacao"
				colvarFk_Avaliacao.DataType = DbType.Int32
				colvarFk_Avaliacao.MaxLength = 0
				colvarFk_Avaliacao.AutoIncrement = False
				colvarFk_Avaliacao.IsNullable = True
				colvarFk_Avaliacao.IsPrimaryKey = False
				colvarFk_Avaliacao.IsForeignKey = False
				colvarFk_Avaliacao.IsReadOnly = False
				schema.Columns.Add(colvarFk_Avaliacao)

				Dim colvarMostrarNaPauta As New TableSchema.TableColumn(schema)
				colvarMostrarNaPauta.ColumnName = "MostrarNaPauta"
				colvarMostrarNaPauta.DataType = DbType.Boolean
				colvarMostrarNaPauta.MaxLength = 0
				colvarMostrarNaPauta.AutoIncrement = False
				colvarMostrarNaPauta.IsNullable = True
				colvarMostrarNaPauta.IsPrimaryKey = False
				colvarMostrarNaPauta.IsForeignKey = False
				colvarMostrarNaPauta.IsReadOnly = False
				schema.Columns.Add(colvarMostrarNaPauta)

				Dim colvarSigla As New TableSchema.TableColumn(schema)
				colvarSigla.ColumnName = "Sigla"
				colvarSigla.DataType = DbType.String
				colvarSigla.MaxLength = 0
				colvarSigla.AutoIncrement = False
				colvarSigla.IsNullable = True
				colvarSigla.IsPrimaryKey = False
				colvarSigla.IsForeignKey = False
				colvarSigla.IsReadOnly = False
				schema.Columns.Add(colvarSigla)

				Dim colvarSubAvaliacaoDefault As New TableSchema.TableColumn(schema)
				colvarSubAvaliacaoDefault.ColumnName = "SubAvaliacaoDefault"
				colvarSubAvaliacaoDefault.DataType = DbType.Boolean
				colvarSubAvaliacaoDefault.MaxLength = 0
				colvarSubAvaliacaoDefault.AutoIncrement = False
				colvarSubAvaliacaoDefault.IsNullable = True
				colvarSubAvaliacaoDefault.IsPrimaryKey = False
				colvarSubAvaliacaoDefault.IsForeignKey = False
				colvarSubAvaliacaoDefault.IsReadOnly = False
				schema.Columns.Add(colvarSubAvaliacaoDefault)

				Dim colvarTexto As New TableSchema.TableColumn(schema)
				colvarTexto.ColumnName = "Texto"
				colvarTexto.DataType = DbType.String
				colvarTexto.MaxLength = 0
				colvarTexto.AutoIncrement = False
				colvarTexto.IsNullable = True
				colvarTexto.IsPrimaryKey = False
				colvarTexto.IsForeignKey = False
				colvarTexto.IsReadOnly = False
				schema.Columns.Add(colvarTexto)

				' Schema checks BaseSchema, so storing it here ends the lazy build. AddSchema then
				' makes the table definition known to the provider by name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_ItemsAvaliacao", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema rather than BaseSchema, so calling this before any constructor still
		''' builds the table definition.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ItemAvaliacao")> _
		Public Property Pk_ItemAvaliacao() As Integer
			Get
				' Read as a plain Integer with no NULL handling, since the schema declares the key
				' not nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_ItemAvaliacao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ItemAvaliacao, value)
			End Set
		End Property

		<XmlAttribute("Fk_Avaliacao")> _
		Public Property Fk_Avaliacao() As Integer
			Get
				' A database NULL reads as 0, so 0 alone cannot tell a missing link from a stored
				' 0. Fk_AvaliacaoHasValue makes that distinction.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Avaliacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' The setter always stores a concrete integer. The only way to put NULL back is
				' Fk_AvaliacaoHasValue = False.
				SetColumnValue(Columns.Fk_Avaliacao, value)
			End Set
		End Property

		''' <summary>
		''' Because XmlIgnore hides this flag from XML, a NULL FK_Avaliacao is written as the
		''' attribute value 0. Deserializing that XML then stores a real 0 instead of NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AvaliacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Avaliacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Avaliacao)
				' False clears the column to NULL. True writes 0 only when the column is currently
				' NULL, so an existing value such as 7 stays 7.
				If Not value Then
					SetColumnValue(Columns.Fk_Avaliacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Avaliacao, 0)
				End If
			End Set
		End Property

		<XmlAttribute("MostrarNaPauta")> _
		Public Property MostrarNaPauta() As Boolean
			Get
				' A NULL reads as False. Use MostrarNaPautaHasValue to tell an unset flag from an
				' explicit False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MostrarNaPauta)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.MostrarNaPauta, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property MostrarNaPautaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.MostrarNaPauta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MostrarNaPauta)
				' True keeps an existing True or False unchanged and fills only a NULL with False.
				' False always writes NULL.
				If Not value Then
					SetColumnValue(Columns.MostrarNaPauta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MostrarNaPauta, False)
				End If
			End Set
		End Property

		<XmlAttribute("Sigla")> _
		Public Property Sigla() As String
			Get
				' String columns get no NULL mapping, so this getter returns Nothing when Sigla is
				' NULL.
				Return GetColumnValue(Of String)(Columns.Sigla)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sigla, value)
			End Set
		End Property

		<XmlAttribute("SubAvaliacaoDefault")> _
		Public Property SubAvaliacaoDefault() As Boolean
			Get
				' A NULL reads as False, the same as an explicit False.
				' SubAvaliacaoDefaultHasValue tells the two apart.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SubAvaliacaoDefault)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.SubAvaliacaoDefault, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property SubAvaliacaoDefaultHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.SubAvaliacaoDefault) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SubAvaliacaoDefault)
				If Not value Then
					SetColumnValue(Columns.SubAvaliacaoDefault, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SubAvaliacaoDefault, False)
				End If
			End Set
		End Property

		<XmlAttribute("Texto")> _
		Public Property Texto() As String
			Get
				' Like Sigla, this can return Nothing when the column is NULL.
				Return GetColumnValue(Of String)(Columns.Texto)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Texto, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Returns the column by position, not by name. This and every accessor below depend on
		''' GetTableSchema adding columns in exactly this order; inserting a column there shifts
		''' every later index.
		''' </summary>
		Public Shared ReadOnly Property Pk_ItemAvaliacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AvaliacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property MostrarNaPautaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property SiglaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property SubAvaliacaoDefaultColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property TextoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' A Visual Basic structure must declare at least one instance member, and that is the only
		''' role of x. The shared fields hold the exact database column names used by
		''' GetColumnValue, SetColumnValue and LoadByParam. Note the capitalised PK_ and FK_
		''' prefixes, which differ from the property names.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_ItemAvaliacao As String = "PK_ItemAvaliacao"
			Public Shared Fk_Avaliacao As String = "FK_Avaliacao"
			Public Shared MostrarNaPauta As String = "MostrarNaPauta"
			Public Shared Sigla As String = "Sigla"
			Public Shared SubAvaliacaoDefault As String = "SubAvaliacaoDefault"
			Public Shared Texto As String = "Texto"
		End Structure
#End Region
	End Class
End Namespace
