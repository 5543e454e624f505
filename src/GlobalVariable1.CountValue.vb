' Reads Excel workbooks through the ACE OLE DB provider into ADO recordsets, and keeps per-feature
' run counters in shared state. GetContentFromDB123Jet_TB runs a caller's SQL against the workbook
' at the shared TB_FilePath. GetContentFromDB_QueryByFormula reads the whole table named by the
' shared tabname, passes one column through Excel's Percentile worksheet function and returns the
' recordset rewound to its first row. CountValue advances the counter picked by a feature name and
' returns the new value. Both readers rely on TB_FilePath or tabname being set on the class before
' they are called.
Imports ADODB
Imports Microsoft.Office.Interop
Imports excel = Microsoft.Office.Interop.Excel

Partial Public Class GlobalVariable1
    ''' <summary>
    ''' Returns a read-only keyset recordset for strSQLStatement. Failures are shown in a message
    ''' box with PRISAREX_Err_Msg instead of being thrown, so the caller can get back a recordset
    ''' that was never opened.
    ''' </summary>
    Public Shared Function GetContentFromDB123Jet_TB(ByVal strFileName As String, ByVal strSQLStatement As String) As ADODB.Recordset
        Dim rs As ADODB.Recordset
        Dim cn As ADODB.Connection
        rs = New ADODB.Recordset
        cn = New ADODB.Connection
        ' The strFileName argument is discarded, so the workbook path always comes from the shared
        ' TB_FilePath.
        strFileName = TB_FilePath
        Try
            Dim strCon As String
            ' HDR=YES makes the first worksheet row supply the column names, so the SQL refers to
            ' fields by those headers.
            strCon = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & strFileName & ";Extended Properties=""Excel 12.0 Xml;HDR=YES"""
            Dim strSQL As String
            strSQL = strSQLStatement
            rs = New ADODB.Recordset
            Try
                cn.ConnectionString = strCon
                ' Mode 1 is ADO's adModeRead, which opens the workbook for reading only.
                cn.Mode = 1
                cn.Open()
                Try
                    ' The recordset opens its own connection from strCon rather than using cn, so
                    ' closing cn below does not close it.
                    rs.Open(strSQL, strCon, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
                Catch ex As Exception
                    ' A failing query is reported here, and execution still goes on to cn.Close,
                    ' so the unopened rs is returned.
                    MessageBox.Show(PRISAREX_Err_Msg, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
            Catch ex As Exception
                MessageBox.Show(PRISAREX_Err_Msg, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
            cn.Close()
        Catch ex As Exception
            MessageBox.Show(PRISAREX_Err_Msg, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        GetContentFromDB123Jet_TB = rs
    End Function
    ''' <summary>
    ''' Reads every row of the table named by tabname from strFileName and copies column StrFld into
    ''' a Double array. It then evaluates Excel's Percentile on that array at fraction k and returns
    ''' the recordset itself.
    ''' </summary>
    Public Shared Function GetContentFromDB_QueryByFormula(ByVal strFileName As String, ByVal strSQLStatement As String, ByVal StrFld As String, ByVal k As Double) As ADODB.Recordset
        Dim cn As ADODB.Connection
        cn = New ADODB.Connection
        Dim strCon As String
        strCon = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & strFileName & ";Extended Properties=""Excel 12.0 Xml;HDR=YES"""
        Dim strSQL As String
        strSQL = strSQLStatement
        Dim xl As Object
        Dim Val_Array() As Double
        Dim R As ADODB.Recordset
        Dim i, IMed As Integer
        Dim smal, large, med As Object
        ' A late-bound Excel instance is used only for its WorksheetFunction, and the Finally
        ' block tells it to quit even when reading fails.
        xl = CreateObject("Excel.Application")
        Try
            R = New ADODB.Recordset
            R.Open("Select * from " & tabname, strCon, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            ' The keyset cursor makes RecordCount report the real row count. With zero rows,
            ' ReDim(-1) gives an empty array and the loop is skipped.
            ReDim Val_Array(R.RecordCount - 1)
            For i = 0 To R.RecordCount - 1
                ' A Null or non-numeric field value fails the conversion to Double, and because
                ' there is no Catch the error propagates once Finally has run.
                Val_Array(i) = R.Fields(StrFld).Value
                R.MoveNext()
            Next
            ' Excel's inclusive Percentile sorts the values and interpolates, and it expects k
            ' from 0 to 1. For example, with 10, 20, 30, 40 and k = 0.25 the position is 3 × 0.25
            ' = 0.75, giving 10 + 0.75 × 10 = 17.5.
            smal = xl.WorksheetFunction.Percentile(Val_Array, k)
            ' The loop leaves the cursor past the last row, so it is rewound before the recordset
            ' goes back to the caller.
            R.MoveFirst()
        Finally
            xl.Quit()
            xl = Nothing
        End Try
        GetContentFromDB_QueryByFormula = R
    End Function
    ''' <summary>
    ''' Maps a feature name to its shared counter, adds one and returns the new value. A name that
    ''' matches no case changes nothing and returns the Integer default of 0.
    ''' </summary>
    Public Shared Function CountValue(ByVal FunName As String) As Integer
        Select Case FunName
            Case "Range_To_PDF"
                ' For example, if RCount holds 4, a Range_To_PDF call stores 5 and returns 5.
                RCount = RCount + 1
                CountValue = RCount
            Case "WorkSheetToImage"
                WCount = WCount + 1
                CountValue = WCount
            Case "SoundEx"
                SCount = SCount + 1
                CountValue = SCount
            Case "Changes"
                HCCount = HCCount + 1
                CountValue = HCCount
            Case "SNumeric"
                SNCount = SNCount + 1
                CountValue = SNCount
            Case "SCharacter"
                SCCount = SCCount + 1
                CountValue = SCCount
            Case "SDate"
                SDCount = SDCount + 1
                CountValue = SDCount
            Case "SKeyfield"
                SKCount = SKCount + 1
                CountValue = SKCount
            Case "Classify"
                CCount = CCount + 1
                CountValue = CCount
            Case "Ageing"
                ACount = ACount + 1
                CountValue = ACount
            Case "MIS"
                MISCount = MISCount + 1
                CountValue = MISCount
            Case "QuickSummarise"
                QSCount = QSCount + 1
                CountValue = QSCount
            Case "KeySummarise"
                KSCount = KSCount + 1
                CountValue = KSCount
            Case "Count"
                ' The keys Count and Total increment the shared fields count and total.
                count = count + 1
                CountValue = count
            Case "Total"
                total = total + 1
                CountValue = total
            Case "CumulativeTotal"
                CumTotal = CumTotal + 1
                CountValue = CumTotal
            Case "Outliers"
                Outliers = Outliers + 1
                CountValue = Outliers
            Case "DupIdentification"
                DICount = DICount + 1
                CountValue = DICount
            Case "UniqueIdentification"
                UICount = UICount + 1
                CountValue = UICount
            Case "RemoveDuplicates"
                RDCount = RDCount + 1
                CountValue = RDCount
            Case "SummarizeDuplicatesSingle"
                SUMDCount = SUMDCount + 1
                CountValue = SUMDCount
            Case "DupNDupIdentification"
                DNDICount = DNDICount + 1
                CountValue = DNDICount
            Case "DupNDupUniqueIdentification"
                DNDUCount = DNDUCount + 1
                CountValue = DNDUCount
            Case "SummariseDuplicates"
                SUMDupCount = SUMDupCount + 1
                CountValue = SUMDupCount
            Case "DSummarizeDuplicatesSingle"
                ' Here, as with DSummarizeDuplicates and DTopLastX below, the counter field has
                ' the same name as its key.
                DSummarizeDuplicatesSingle = DSummarizeDuplicatesSingle + 1
                CountValue = DSummarizeDuplicatesSingle
            Case "DSummarizeDuplicates"
                DSummarizeDuplicates = DSummarizeDuplicates + 1
                CountValue = DSummarizeDuplicates
            Case "NumGaps"
                NGapsCount = NGapsCount + 1
                CountValue = NGapsCount
            Case "CharGaps"
                CGapCount = CGapCount + 1
                CountValue = CGapCount
            Case "DateGaps"
                DGapsCount = DGapsCount + 1
                CountValue = DGapsCount
            Case "Sequence"
                SeqCount = SeqCount + 1
                CountValue = SeqCount
            Case "Periodicity"
                PerCount = PerCount + 1
                CountValue = PerCount
            Case "DateDifference"
                DDCount = DDCount + 1
                CountValue = DDCount
            Case "TopLastRecord"
                TLXCount = TLXCount + 1
                CountValue = TLXCount
            Case "DTopLastX"
                DTopLastX = DTopLastX + 1
                CountValue = DTopLastX
            ' JoinSheets and CompareNColumn both advance JCount, so they share one sequence. A
            ' join followed by a compare yields consecutive values.
            Case "JoinSheets"
                JCount = JCount + 1
                CountValue = JCount
            Case "CompareNColumn"
                JCount = JCount + 1
                CountValue = JCount
            Case "RelationShipBuilder"
                RBCount = RBCount + 1
                CountValue = RBCount
            Case "CompareFiles"
                CFCount = CFCount + 1
                CountValue = CFCount
            Case "AppendFiles"
                AFCount = AFCount + 1
                CountValue = AFCount
            Case "AuthenticationCheck"
                ACCount = ACCount + 1
                CountValue = ACCount
            Case "RandomSampling"
                RSCount = RSCount + 1
                CountValue = RSCount
            Case "SystematicSampling"
                SSCount = SSCount + 1
                CountValue = SSCount
            Case "Sheet"
                CSheet = CSheet + 1
                CountValue = CSheet
            Case "SplitColumn"
                SPColCount = SPColCount + 1
                CountValue = SPColCount
            Case "CombineColumn"
                CCCount = CCCount + 1
                CountValue = CCCount
            Case "QueryByFormula"
                QBFCount = QBFCount + 1
                CountValue = QBFCount
            Case "SplitSheetByGroup"
                SSBGCount = SSBGCount + 1
                CountValue = SSBGCount
            Case "Index"
                IndexCount = IndexCount + 1
                CountValue = IndexCount
            Case "OutOfMask"
                OFMask = OFMask + 1
                CountValue = OFMask
            ' The short keys DC, SN, SC and SD each increment a field of the same name.
            Case "DC"
                DC = DC + 1
                CountValue = DC
            Case "SN"
                SN = SN + 1
                CountValue = SN
            Case "SC"
                SC = SC + 1
                CountValue = SC
            Case "SD"
                SD = SD + 1
                CountValue = SD
            ' DAgeing advances DA, which is a different counter from the ACount used by Ageing.
            Case "DAgeing"
                DA = DA + 1
                CountValue = DA
            Case "DMIS"
                DMIS = DMIS + 1
                CountValue = DMIS
            Case "DCount"
                DCount = DCount + 1
                CountValue = DCount
            Case "DTotal"
                DTotal = DTotal + 1
                CountValue = DTotal
            ' SumDC and SumQC both advance SUMQC, so they share one sequence, while SumKC keeps
            ' its own.
            Case "SumDC"
                SUMQC = SUMQC + 1
                CountValue = SUMQC
            Case "SumKC"
                SumKC = SumKC + 1
                CountValue = SumKC
            Case "SumQC"
                SUMQC = SUMQC + 1
                CountValue = SUMQC
            ' Each Benford digit test has its own counter, so running one test does not move
            ' another test's number.
            Case "Benfords_FirstDigit"
                BenCount1 = BenCount1 + 1
                CountValue = BenCount1
            Case "Benfords_SecondDigit"
                BenCount2 = BenCount2 + 1
                CountValue = BenCount2
            Case "Benfords_ThirdDigit"
                BenCount3 = BenCount3 + 1
                CountValue = BenCount3
            Case "Benfords_FourthDigit"
                BenCount4 = BenCount4 + 1
                CountValue = BenCount4
            Case "Benfords_FirstTwoDigits"
                BenCountF2 = BenCountF2 + 1
                CountValue = BenCountF2
            Case "Benfords_FirstThreeDigits"
                BenCountF3 = BenCountF3 + 1
                CountValue = BenCountF3
            Case "StraRandomNumeric"
                StrRanNumeric = StrRanNumeric + 1
                CountValue = StrRanNumeric
            Case "SRSDate"
                StrRanDate = StrRanDate + 1
                CountValue = StrRanDate
            ' Counters are only ever increased in this method; nothing here resets them.
            Case "SRSCharacter"
                StrRanChar = StrRanChar + 1
                CountValue = StrRanChar
        End Select
    End Function
End Class
