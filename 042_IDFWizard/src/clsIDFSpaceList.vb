' Keeps a named list of spaces as two parallel lists, one of indexes and one of names, plus
' free-text details. The read-only properties return the live lists, so callers fill them by
' adding items directly. Nothing here keeps the two lists the same length.
Option Strict Off
Option Explicit On
Imports System.Collections.Generic
Public Class clsIDFSpaceList
    Private myName As String
    Private mySpaceIndex As New List(Of Long)
    Private mySpaceNames As New List(Of String)
    Private myDetails As String

    Public Property Name As String
        Get
            Name = myName
        End Get
        Set(value As String)
            myName = value
        End Set
    End Property
    Public Property Details As String
        Get
            Details = myDetails
        End Get
        Set(value As String)
            myDetails = value
        End Set
    End Property
    Public ReadOnly Property SpaceIndex As List(Of Long)
        Get
            SpaceIndex = mySpaceIndex
        End Get
    End Property
    Public ReadOnly Property SpaceNames As List(Of String)
        Get
            SpaceNames = mySpaceNames
        End Get
    End Property
End Class
