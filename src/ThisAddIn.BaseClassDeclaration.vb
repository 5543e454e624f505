Imports System.Security
Imports System.Security.Cryptography
Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports Newtonsoft.Json
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel.XlListDataType
Imports Microsoft.Office.Interop.Excel.XlColumnDataType
Imports Microsoft.Win32
Imports WINCER_GRD


Partial Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase

End Class
