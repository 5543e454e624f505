' Builds the add-in's entries on Excel's cell right-click menu.
' Common_RightClick_Function_for_eCAAT_BI_TS decides which top-level popups to show and where.
' Add_Right_Click_Menus then classifies the selection, clears earlier entries and, for a
' single-cell selection, inserts the popups and a Search And Run button. Helpers fill each popup
' with buttons stored in class members, several found by reflection on name prefixes, so handlers
' declared on those members follow the newest buttons. RightClick_Status is set here and read by
' DeleteMenu, and it decides whether any removal happens.
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Office.Core
Imports Office = Microsoft.Office.Core
Partial Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase

#Region "Parts Declaration"
#Region "Parts Declaration 1"

    '<Drill_Down Menus (ECAAT)>

    '</Drill_Down Menus (ECAAT)>

    '<Drill_Down Menus (TCAAT)>
    '</Drill_Down Menus (TCAAT)>

#End Region
#Region "Parts Declaration 2"

#End Region
#End Region

#Region "Common_Right_Click_Function_for_eCAAT_BI_TS"
    Public Sub Common_RightClick_Function_for_eCAAT_BI_TS()
        Dim SheetName1 As New ArrayList
        Dim TCT_RC As Integer = 0
        Dim TCAAT_RC As Integer = 0
        Dim TCAATPro As Integer = 0
        Dim AUTOTCAATPro As Integer = 0
        Try
            ' Only the ribbon's T-CAAT visibility feeds this list, so it holds either nothing or
            ' just "T-CAAT".
            If (Globals.Ribbons.Ribbon1.T_CAAT.Visible = True) Then
                SheetName1.Add("T-CAAT")
            End If

            ' An entry's menu position is its list index plus one. With "T-CAAT" as the only
            ' possible entry, TCAAT_RC becomes 1 or stays 0.
            For SheetName2 As Integer = 0 To SheetName1.Count - 1
                If (SheetName1(SheetName2).ToString = "T-CAAT") Then
                    TCAAT_RC = SheetName2 + 1


                End If

            Next
            ' TCT_RC, TCAATPro and AUTOTCAATPro are never changed here, so they pass 0 and those
            ' three popups are skipped.
            Add_Right_Click_Menus(TCT_RC, TCAAT_RC, TCAATPro, AUTOTCAATPro)

        Catch ex As Exception
            ' DeleteMenu removes entries only when RightClick_Status is "Cell", so after a
            ' "Column" selection this does nothing.
            DeleteMenu()
        End Try
    End Sub
#End Region

#Region "Add_Right_Click_Menus"
    Public Sub Add_Right_Click_Menus(ByVal TCT_RC As Integer, ByVal TCAAT_RC As Integer, ByVal TCAATPro As Integer, ByVal AUTOTCAATPro As Integer)
        Try
            Dim Cell_Address As String
            ' Address is read late-bound. If the selection is not a range and the read throws, the
            ' Catch leaves RightClick_Status at its previous value.
            Cell_Address = Globals.ThisAddIn.Application.Selection.[Address]
            Cell_Address = Cell_Address.Replace("$", "")
            ' "$A$1:$B$3" becomes "A1:B3", which contains a colon and counts as "Column" even
            ' though it is a block. Only a single cell gives "Cell".
            If Cell_Address.Contains(":") Then
                RightClick_Status = "Column"
            Else
                RightClick_Status = "Cell"
            End If


        Catch ex As Exception

        End Try

        If RightClick_Status = "Cell" Then
            Dim Counter As Integer
            Counter = 0

            ' Entries are deleted by caption first. Reset then returns the built-in Cell bar to
            ' its default layout, so each rebuild starts without old entries and adds no
            ' duplicates.
            DeleteMenu()

            Me.Application.CommandBars("Cell").Reset()
            With Application.CommandBars("Cell")
                Dim TCAAT_Control As CommandBarControl
                Dim TCT_Template_Control As CommandBarControl
                Dim TCAAT_Control_Pro As CommandBarControl
                Dim AUTO_TCAAT_Pro As CommandBarControl
                If TCAAT_RC <> 0 Then
                    Try
                        ' The positional arguments are Id 1, no Parameter, Before at TCAAT_RC, and
                        ' Temporary True. Temporary controls are not saved with Excel's command
                        ' bars.
                        TCAAT_Control = .Controls.Add(Office.MsoControlType.msoControlPopup, 1, , TCAAT_RC, True)
                        ' Counter counts popups whose Add succeeded. Each popup has its own Try,
                        ' so one failure does not stop the others.
                        Counter = Counter + 1
                        With TCAAT_Control
                            .Caption = "T-CAAT"
                            .BeginGroup = True
                        End With
                        TCAAT_Right_Click_Controls(TCAAT_Control)
                    Catch ex As Exception
                    End Try
                End If

                If TCT_RC <> 0 Then
                    Try
                        TCT_Template_Control = .Controls.Add(Office.MsoControlType.msoControlPopup, 1, , TCT_RC, True)
                        Counter = Counter + 1
                        With TCT_Template_Control
                            .Caption = "AUTO T-CAAT"
                            .BeginGroup = True
                        End With
                        TC_Template_Right_Click_Controls(TCT_Template_Control)
                    Catch ex As Exception
                    End Try
                End If

                If TCAATPro <> 0 Then
                    Try
                        TCAAT_Control_Pro = .Controls.Add(Office.MsoControlType.msoControlPopup, 1, , TCAATPro, True)
                        Counter = Counter + 1
                        With TCAAT_Control_Pro
                            .Caption = "T-CAATPro"
                            .BeginGroup = True
                        End With
                        TCAATPro_Right_Click_Controls(TCAAT_Control_Pro)
                    Catch ex As Exception
                    End Try
                End If

                If AUTOTCAATPro <> 0 Then
                    Try
                        AUTO_TCAAT_Pro = .Controls.Add(Office.MsoControlType.msoControlPopup, 1, , AUTOTCAATPro, True)
                        Counter = Counter + 1
                        With AUTO_TCAAT_Pro
                            .Caption = "AUTO T-CAATPro"
                            .BeginGroup = True
                        End With
                        AUTO_TCAATPro_Right_Click_Controls(AUTO_TCAAT_Pro)
                    Catch ex As Exception
                    End Try
                End If
                If Globals.Ribbons.Ribbon1.T_CAAT.Visible = True Then
                    ' Before at Counter + 1 places the button right after the popups. With only
                    ' T-CAAT added, Counter is 1 and the button goes to position 2. This Add has
                    ' no Try of its own, so a failure reaches the caller's Catch.
                    TCAAT_SearchRun_Btn = .Controls.Add(Office.MsoControlType.msoControlButton, 1, , Counter + 1, True)
                    TCAAT_SearchRun_Btn.Caption = "T-CAAT - Search And Run"
                    Counter = Counter + 1
                End If

            End With
        End If
    End Sub
#End Region

    ''' <summary>The cell menu's "T-CAAT - Search And Run" opens Search & Run as the ribbon's button does.</summary>
    Private Sub TCAAT_SearchRun_Btn_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles TCAAT_SearchRun_Btn.Click
        T_CAAT_Search_and_Run()
    End Sub

#Region "Delete_Menu"
    Public Sub DeleteMenu()
        If RightClick_Status = "Cell" Then
            ' Each Delete looks up a control by caption. A caption that is not present raises an
            ' error, which is skipped so the remaining deletes still run.
            On Error Resume Next
            Application.CommandBars("Cell").Controls("T-CAAT - Search And Run").Delete()
            Application.CommandBars("Cell").Controls("T-CAAT").Delete()
            Application.CommandBars("Cell").Controls("AUTO T-CAAT").Delete()
            Application.CommandBars("Cell").Controls("T-CAATPro").Delete()
            Application.CommandBars("Cell").Controls("AUTO T-CAATPro").Delete()
        End If
    End Sub

#Region "Right Click Functions"
    Public Sub TC_Template_Right_Click_Controls(ByVal TC_Template_Control As Office.CommandBarControl)
        Dim By_Process_Menu, By_Function_Menu As Office.CommandBarControl

        ' Before 1 and 2 keep "By Process" above "By Function" within the popup.
        By_Process_Menu = TC_Template_Control.Controls.Add(Office.MsoControlType.msoControlPopup, Id:=1, Temporary:=True, Before:=1)
        By_Process_Menu.Caption = "By Process"

        ' Each new button is assigned to a class member, which replaces whatever button that
        ' member held from an earlier rebuild.
        By_Process_Profile = By_Process_Menu.Controls.Add(Office.MsoControlType.msoControlButton)
        By_Process_Profile.Caption = "Profile"

        By_Process_Accounting = By_Process_Menu.Controls.Add(Office.MsoControlType.msoControlButton)
        By_Process_Accounting.Caption = "Accounting"

        By_Process_Inventory = By_Process_Menu.Controls.Add(Office.MsoControlType.msoControlButton)
        By_Process_Inventory.Caption = "Inventory"

        By_Process_CostCentre = By_Process_Menu.Controls.Add(Office.MsoControlType.msoControlButton)
        By_Process_CostCentre.Caption = "Cost Centre"

        By_Process_Payroll = By_Process_Menu.Controls.Add(Office.MsoControlType.msoControlButton)
        By_Process_Payroll.Caption = "Payroll"

        By_Process_Reports = By_Process_Menu.Controls.Add(Office.MsoControlType.msoControlButton)
        ' The member named Reports is captioned "Registers", the same label the T-CAAT popup uses
        ' for its Reports_ buttons.
        By_Process_Reports.Caption = "Registers"

        By_Process_Analyse = By_Process_Menu.Controls.Add(Office.MsoControlType.msoControlButton)
        By_Process_Analyse.Caption = "Analyse"

        By_Function_Menu = TC_Template_Control.Controls.Add(Office.MsoControlType.msoControlPopup, Id:=1, Temporary:=True, Before:=2)
        By_Function_Menu.Caption = "By Function"

        By_Function_Masters = By_Function_Menu.Controls.Add(Office.MsoControlType.msoControlButton)
        By_Function_Masters.Caption = "Masters"

        By_Function_Transactions = By_Function_Menu.Controls.Add(Office.MsoControlType.msoControlButton)
        By_Function_Transactions.Caption = "Transactions"

        By_Function_Reportss = By_Function_Menu.Controls.Add(Office.MsoControlType.msoControlButton)
        By_Function_Reportss.Caption = "Reports"

        TC_Template_Control.Visible = True

    End Sub

#End Region
#End Region
#Region "T-CAAT and T-CAATPro popups"
    ''' <summary>
    ''' Fills the "T-CAAT" popup: one submenu per process, holding the context-menu buttons whose
    ''' fields carry that process's prefix, in declaration order. Each button's caption is its field
    ''' name after the prefix; assigning the field joins its Handles-clause handler.
    ''' </summary>
    Public Sub TCAAT_Right_Click_Controls(ByVal TCAAT_Control As Office.CommandBarControl)
        ' Each row pairs a submenu caption with a member-name prefix. "Payroll" appears twice, so
        ' Payroll_ and Compliances_ buttons share one Payroll submenu.
        Dim sections As String(,) = {{"Configuration", "Configure_"}, {"Documentation", "Doc_"}, {"Profile", "Profile_"},
            {"Accounting", "Acc_"}, {"Inventory", "Inven_"}, {"Cost Centre", "Cost_Centre_"}, {"Payroll", "Payroll_"},
            {"Payroll", "Compliances_"}, {"GST", "GST_"}, {"Registers", "Reports_"}, {"Analyse", "Analyse_"}}
        Dim menus As New Dictionary(Of String, Office.CommandBarControl)
        For k As Integer = 0 To sections.GetLength(0) - 1
            ' The dictionary creates each caption's submenu once. Submenus are appended in
            ' first-appearance order, since no Before is given.
            If Not menus.ContainsKey(sections(k, 0)) Then
                menus(sections(k, 0)) = TCAAT_Control.Controls.Add(Office.MsoControlType.msoControlPopup, Id:=1, Temporary:=True)
                menus(sections(k, 0)).Caption = sections(k, 0)
            End If
            Add_Prefixed_Buttons(menus(sections(k, 0)), sections(k, 1))
        Next
        TCAAT_Control.Visible = True
    End Sub

    ''' <summary>Fills the "T-CAATPro" popup with the TCP_ buttons.</summary>
    Public Sub TCAATPro_Right_Click_Controls(ByVal TCAATPro_Control As Office.CommandBarControl)
        Add_Prefixed_Buttons(TCAATPro_Control, "TCP_")
        TCAATPro_Control.Visible = True
    End Sub

    Private Sub Add_Prefixed_Buttons(ByVal Menu As Office.CommandBarControl, ByVal Prefix As String)
        ' GetProperties returns public properties, which include WithEvents members because they
        ' compile to properties. Sorting by MetadataToken gives a fixed order tied to metadata
        ' definition order, where GetProperties itself promises none.
        For Each prop As Reflection.PropertyInfo In Me.GetType().GetProperties().OrderBy(Function(x) x.MetadataToken)
            ' The type must be exactly CommandBarButton. The prefix test ignores case, so a member
            ' starting "doc_" also lands under Documentation.
            If prop.PropertyType Is GetType(Office.CommandBarButton) AndAlso prop.Name.StartsWith(Prefix, StringComparison.OrdinalIgnoreCase) Then
                Dim btn As Office.CommandBarButton = Menu.Controls.Add(Office.MsoControlType.msoControlButton)
                ' A member named Doc_Trial_Balance with prefix "Doc_" gets the caption "Trial
                ' Balance".
                btn.Caption = prop.Name.Substring(Prefix.Length).Replace("_", " ")
                ' Storing the new button in the member replaces the previous one on every rebuild,
                ' so only the latest button stays tied to the member's handlers.
                prop.SetValue(Me, btn)
            End If
        Next
    End Sub
#End Region
End Class
