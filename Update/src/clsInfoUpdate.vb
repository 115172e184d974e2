' Declares a class holding private version and information strings.
Imports System

Public Class clsInfoUpdate
    Private _Versione As String
    Private _Informazione As String
End Class
