Imports SubSonic

Namespace DAL
    Partial Public Class ProvaRecuperacao

        ' FK_EmailEnviado: the sent e-mail (E_EmailEnviado) that notified the student of the exam, as
        ' EmailApagado links its e-mail; the column is read and written by the Profissional notification
        ' only, so it is not part of the record's generated schema (Save leaves it alone).
        Private Shared _fkEmailEnviadoColumn As TableSchema.TableColumn

        Public Shared ReadOnly Property Fk_EmailEnviadoColumn() As TableSchema.TableColumn
            Get
                If _fkEmailEnviadoColumn Is Nothing Then
                    _fkEmailEnviadoColumn = New TableSchema.TableColumn(Schema) With {
                        .ColumnName = Columns.Fk_EmailEnviado, .DataType = DbType.Int32, .IsNullable = True,
                        .IsForeignKey = True, .ForeignKeyTableName = "E_EmailEnviado"}
                End If
                Return _fkEmailEnviadoColumn
            End Get
        End Property

        Partial Public Structure Columns
            Public Shared Fk_EmailEnviado As String = "FK_EmailEnviado"
        End Structure

    End Class
End Namespace
