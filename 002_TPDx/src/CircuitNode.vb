''' <summary>
''' Tree node whose kind is fixed at construction by three flags (circuit, group, refrigerant) that
''' are exposed read-only, plus a free Details string; Name reads the node Text and writes it only
''' for nodes that are neither circuit nor group.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> Public Class CircuitNode : Inherits EDSL.Controls.Tree.Node
    Public Sub New(ByVal txt As String, ByVal iscirc As Boolean, ByVal isgrp As Boolean, ByVal isref As Boolean)
        Me.Text = txt
        isCircuitField = iscirc
        isGroupField = isgrp
        isRefField = isref
    End Sub

    Public Property Name() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal value As String)
            ' Renames of circuit or group nodes are silently ignored; a refrigerant node can be
            ' renamed.
            If Me.IsCircuit = False AndAlso Me.IsGroup = False Then
                Me.Text = value
                ' Tag must hold an object with a settable Name, which is kept equal to the node
                ' Text.
                Me.Tag.Name = value
            End If
        End Set
    End Property

    Public Property Details() As String
        Get
            Return detailsField
        End Get
        Set(ByVal value As String)
            detailsField = value
        End Set
    End Property

    Public ReadOnly Property IsCircuit() As Boolean
        Get
            Return isCircuitField
        End Get
    End Property

    Public ReadOnly Property IsGroup() As Boolean
        Get
            Return isGroupField
        End Get
    End Property

    Public ReadOnly Property IsRefrigerant() As Boolean
        Get
            Return isRefField
        End Get
    End Property

    Private isCircuitField As Boolean
    Private isGroupField As Boolean
    Private isRefField As Boolean
    Private detailsField As String
End Class
