' Defines a fixed-size dialog titled "A/c Squared-Off During Year". It holds a hidden, read-only
' grid whose seven columns cover particulars and the debit and credit amounts for opening balance,
' transactions and closing balance. Three private helpers are included: one turns a two-digit
' month number into a short month name, one writes an XML string to a fixed file after removing
' UDF tag lines, and one releases a COM object and then forces a garbage collection.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_AccSquared
    Inherits System.Windows.Forms.Form

    Public AccSquardStartYear As String = Nothing

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base class Dispose still runs even if disposing the
        ' component container throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_AccSquared))
        Me.Dgv_Display = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.Dgv_Display, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Dgv_Display
        '
        Me.Dgv_Display.AllowUserToAddRows = False
        Me.Dgv_Display.AllowUserToDeleteRows = False
        Me.Dgv_Display.BackgroundColor = System.Drawing.Color.White
        Me.Dgv_Display.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv_Display.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn7, Me.DataGridViewTextBoxColumn8, Me.DataGridViewTextBoxColumn9, Me.Column8, Me.Column9})
        Me.Dgv_Display.Location = New System.Drawing.Point(12, 12)
        Me.Dgv_Display.Name = "Dgv_Display"
        Me.Dgv_Display.ReadOnly = True
        Me.Dgv_Display.Size = New System.Drawing.Size(269, 63)
        Me.Dgv_Display.TabIndex = 21
        Me.Dgv_Display.Visible = False
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Particulars"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Width = 200
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = "Op Bal Debit"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "Op Bal Credit"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "Tr Debit"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.HeaderText = "Tr Credit"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.ReadOnly = True
        '
        'Column8
        '
        Me.Column8.HeaderText = "Clo Bal Debit"
        Me.Column8.Name = "Column8"
        Me.Column8.ReadOnly = True
        '
        'Column9
        '
        Me.Column9.HeaderText = "Clo Bal Credit"
        Me.Column9.Name = "Column9"
        Me.Column9.ReadOnly = True
        '
        'Frm_AccSquared
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(300, 86)
        Me.Controls.Add(Me.Dgv_Display)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_AccSquared"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "A/c Squared-Off During Year"
        CType(Me.Dgv_Display, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Dgv_Display As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn

    Private Sub Frm_AccSquared_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Only the exact zero-padded strings "01" to "12" match. For example, "07" returns "Jul",
    ''' while "7" or "13" fall through and come back unchanged.
    ''' </summary>
    Private Function getMonthName(Num As String) As String
        Try
            If Num = "01" Then Return "Jan"
            If Num = "02" Then Return "Feb"
            If Num = "03" Then Return "Mar"
            If Num = "04" Then Return "Apr"
            If Num = "05" Then Return "May"
            If Num = "06" Then Return "Jun"
            If Num = "07" Then Return "Jul"
            If Num = "08" Then Return "Aug"
            If Num = "09" Then Return "Sep"
            If Num = "10" Then Return "Oct"
            If Num = "11" Then Return "Nov"
            If Num = "12" Then Return "Dec"
        Catch ex As Exception

        End Try
        Return Num
    End Function

    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            Try
                ' Any failure to delete the old file is swallowed here, and WriteAllLines below
                ' overwrites the file anyway.
                If IO.File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            ' vbCrLf is listed first so a Windows line break splits once and does not leave an
            ' empty entry between CR and LF.
            Dim array As String() = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            '' create extra lines list form orig array
            Dim newlist As New List(Of String)(array)
            '' loop trough array backwards
            For index = newlist.Count - 1 To 0 Step -1
                ' if line contains a UDF tag remove it from list
                If newlist(index).Contains("<UDF:") Or newlist(index).Contains("</UDF:") Then newlist.RemoveAt(index)
            Next
            '' write to file
            System.IO.File.WriteAllLines(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML", newlist)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Obj is passed ByVal, so setting it to Nothing only clears the local copy. GC.Collect runs in
    ''' Finally whether or not the release throws.
    ''' </summary>
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub
End Class
