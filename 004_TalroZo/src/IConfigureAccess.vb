' Declares two read-only strings, Grupo and NomeDescritivo, that implementers must expose.
Imports System.ComponentModel
Imports InovarDal
Imports TalroZo.EnsinoBasico.Disciplina

Public Interface IConfigureAccess
    ReadOnly Property Grupo As String
    ReadOnly Property NomeDescritivo As String
End Interface
