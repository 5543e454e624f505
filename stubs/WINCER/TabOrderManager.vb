' Stand-in for the outside "TabOrderManager" component: gives the controls of a form tab indexes in
' reading order, row by row (AcrossFirst) or column by column (DownFirst), container by container.
Imports System.Windows.Forms
Imports System.Linq

Public Class TabOrderManager
    Public Enum TabScheme
        None
        AcrossFirst
        DownFirst
    End Enum

    Private ReadOnly container As Control

    Public Sub New(container As Control)
        Me.container = container
    End Sub

    Public Sub SetTabOrder(scheme As TabScheme)
        If scheme = TabScheme.None Then Return
        Order(container, scheme)
    End Sub

    Private Shared Sub Order(parent As Control, scheme As TabScheme)
        Dim kids = parent.Controls.Cast(Of Control)()
        Dim sorted = If(scheme = TabScheme.AcrossFirst,
                        kids.OrderBy(Function(c) c.Top).ThenBy(Function(c) c.Left),
                        kids.OrderBy(Function(c) c.Left).ThenBy(Function(c) c.Top)).ToList()
        For i As Integer = 0 To sorted.Count - 1
            sorted(i).TabIndex = i
            Order(sorted(i), scheme)
        Next
    End Sub
End Class
