' Switches on double buffering for grids, grid header cells and any other control by setting their
' protected DoubleBuffered property through reflection, since outside code cannot set it directly.
' Each method looks up the non-public instance property and writes the flag.
Imports System.Reflection
Imports System.Windows.Forms

Namespace ExtensionMethods
Module ExtensionMethods

    <System.Runtime.CompilerServices.Extension()>
    Sub DoubleBuffered(ByVal dgv As DataGridView, ByVal setting As Boolean)

        Dim dgvType As Type = dgv.[GetType]()
        Dim pi As PropertyInfo = dgvType.GetProperty("DoubleBuffered", BindingFlags.Instance Or BindingFlags.NonPublic)
        pi.SetValue(dgv, setting, Nothing)
    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Sub DoubleBuffered(ByVal dgv As DataGridViewColumnHeaderCell, ByVal setting As Boolean)

        Dim dgvType As Type = dgv.[GetType]()
        Dim pi As PropertyInfo = dgvType.GetProperty("DoubleBuffered", BindingFlags.Instance Or BindingFlags.NonPublic)
        ' If the runtime type of the header cell has no such property, the lookup returns Nothing
        ' and the call does nothing.
        If pi IsNot Nothing Then
            pi.SetValue(dgv, setting, Nothing)
        End If
    End Sub


    <System.Runtime.CompilerServices.Extension()>
    Public Sub SetDoubleBuffered(ByVal c As System.Windows.Forms.Control)
        ' In a Remote Desktop session the control is left as it is.
        If System.Windows.Forms.SystemInformation.TerminalServerSession Then
            Return
        End If

        ' Looking the property up on Control itself, not on the runtime type, finds it for every
        ' derived control.
        Dim aProp As System.Reflection.PropertyInfo = GetType(System.Windows.Forms.Control).GetProperty("DoubleBuffered", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)

        aProp.SetValue(c, True, Nothing)
    End Sub
End Module
End Namespace
