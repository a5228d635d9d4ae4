''' <summary>
''' A tree node holding display text, a details string and three flags fixed at construction; its
''' name can be changed only on nodes that are neither circuits nor groups.
''' </summary>
<System.Runtime.InteropServices.ComVisibleAttribute(False)> _
Public Class CircuitNode
    Inherits EDSL.Controls.Tree.Node

    Private isCircuitField As Boolean
    Private isGroupField As Boolean
    Private isRefField As Boolean
    Private detailsField As String
    ''' <summary>
    ''' The three flags can only be set here, because their properties are read-only.
    ''' </summary>
    Public Sub New(txt As String, iscirc As Boolean, isgrp As Boolean, isref As Boolean)
        Text = txt
        isCircuitField = iscirc
        isGroupField = isgrp
        isRefField = isref
    End Sub
    Public Property Name As String
        Get
            Return Text
        End Get
        Set
            ' For circuit and group nodes the assignment is silently ignored.
            If Not IsCircuit And Not IsGroup Then
                Text = Value
                ' Text is already updated before this line, so if Tag lacks a writable Name the
                ' node is left half-renamed.
                Tag.Name = Value
            End If
        End Set
    End Property
    Public Property Details As String
        Get
            Return detailsField
        End Get
        Set
            detailsField = Value
        End Set
    End Property
    Public ReadOnly Property IsCircuit As Boolean
        Get
            Return isCircuitField
        End Get
    End Property
    Public ReadOnly Property IsGroup As Boolean
        Get
            Return isGroupField
        End Get
    End Property
    Public ReadOnly Property IsRefrigerant As Boolean
        Get
            Return isRefField
        End Get
    End Property
End Class
