Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the P_CalendarioMomento table.
	''' </summary>
	<Serializable()> _
	Public Partial Class CalendarioMomento
		Inherits ActiveRecord(Of CalendarioMomento)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Sets up the schema, applies defaults and marks the record new, so Save performs an
		''' insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this never calls InitSetDefaults. Database
		''' defaults come in only through ForceDefaults when useDatabaseDefaults is True.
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
		''' Loads by primary key without MarkNew, so the record's new-or-existing state comes from
		''' the load.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the first row matching the named column and value. Take the name from Columns so
		''' it matches the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor runs this before touching columns, so the shared schema is ready for
		''' defaults and loads.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' If no constructor has built the schema yet, this getter builds it, so shared accessors
		''' can be called first.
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
		''' Creates four columns once per type, behind IsSchemaInitialized, and hands the finished
		''' table to the provider. The add order sets the positions 0 to 3 used by the typed column
		''' properties.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("P_CalendarioMomento", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_CalendarioMomento As New TableSchema.TableColumn(schema)
				colvarPk_CalendarioMomento.ColumnName = "PK_CalendarioMomento"
				colvarPk_CalendarioMomento.DataType = DbType.Int32
				colvarPk_CalendarioMomento.MaxLength = 0
				' The key is filled in by the database on insert, so new records leave it unset.
				colvarPk_CalendarioMomento.AutoIncrement = True
				colvarPk_CalendarioMomento.IsNullable = False
				colvarPk_CalendarioMomento.IsPrimaryKey = True
				colvarPk_CalendarioMomento.IsForeignKey = False
				colvarPk_CalendarioMomento.IsReadOnly = False
				schema.Columns.Add(colvarPk_CalendarioMomento)

				Dim colvarModifiedBy As New TableSchema.TableColumn(schema)
				colvarModifiedBy.ColumnName = "ModifiedBy"
				colvarModifiedBy.DataType = DbType.String
				colvarModifiedBy.MaxLength = 0
				colvarModifiedBy.AutoIncrement = False
				colvarModifiedBy.IsNullable = True
				colvarModifiedBy.IsPrimaryKey = False
				colvarModifiedBy.IsForeignKey = False
				colvarModifiedBy.IsReadOnly = False
				schema.Columns.Add(colvarModifiedBy)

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

				Dim colvarOficial As New TableSchema.TableColumn(schema)
				colvarOficial.ColumnName = "Oficial"
				' Oficial is a nullable boolean. The property below collapses null into False.
				colvarOficial.DataType = DbType.Boolean
				colvarOficial.MaxLength = 0
				colvarOficial.AutoIncrement = False
				colvarOficial.IsNullable = True
				colvarOficial.IsPrimaryKey = False
				colvarOficial.IsForeignKey = False
				colvarOficial.IsReadOnly = False
				schema.Columns.Add(colvarOficial)

				BaseSchema = schema
				' The provider stores this schema under the table name and uses it for queries on
				' the table.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("P_CalendarioMomento", schema)
			End If
		End Sub

		''' <summary>
		''' Reads Schema, not BaseSchema, so the query always has an initialized table description.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_CalendarioMomento")> _
		Public Property Pk_CalendarioMomento() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_CalendarioMomento)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_CalendarioMomento, value)
			End Set
		End Property

		<XmlAttribute("ModifiedBy")> _
		Public Property ModifiedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.ModifiedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ModifiedBy, value)
			End Set
		End Property

		<XmlAttribute("Designacao")> _
		Public Property Designacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Designacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Designacao, value)
			End Set
		End Property

		<XmlAttribute("Oficial")> _
		Public Property Oficial() As Boolean
			Get
				' Null is returned as False, making a missing value indistinguishable from an
				' explicit False. OficialHasValue exposes the difference.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Oficial)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Oficial, value)
			End Set
		End Property

		''' <summary>
		''' Because this flag is XmlIgnore, a null Oficial is serialized as False and restored as a
		''' stored False.
		''' </summary>
		<XmlIgnore()> _
		Public Property OficialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Oficial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Oficial)
				' False writes null. True on a null column writes False. True with an existing
				' value leaves it unchanged.
				If Not value Then
					SetColumnValue(Columns.Oficial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Oficial, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positions 0 to 3 here must follow the order in which GetTableSchema added the columns.
		''' </summary>
		Public Shared ReadOnly Property Pk_CalendarioMomentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DesignacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property OficialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure needs at least one instance member, so this field exists
			''' only to satisfy that rule.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' These values must match the ColumnName strings in GetTableSchema, since the
			''' properties look columns up by them. Being shared fields rather than constants, a
			''' run-time assignment would redirect every property that uses the name.
			''' </summary>
			Public Shared Pk_CalendarioMomento As String = "PK_CalendarioMomento"
			Public Shared ModifiedBy As String = "ModifiedBy"
			Public Shared Designacao As String = "Designacao"
			Public Shared Oficial As String = "Oficial"
		End Structure
#End Region
	End Class
End Namespace
