' Applies the database logon details held in hpr5conn to a Crystal report document before it is
' shown. With Option Strict Off the report and connection objects are typed as Object and their
' members are resolved at run time. A report whose file name ends in HPR602T.RPT gets a new
' ConnectionInfo. Any other report has its login applied to its connections, its tables and its
' subreports' tables, and is then passed to SetConnectionToReport.
Option Strict Off
Partial Public Class frmCrystalReportsViewer
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' In the non-HPR602T branch this sets the sqlAuthMode field, so later readers of that field
    ''' see the mode of the last report handled here.
    ''' </summary>
    Private Sub logonServerRep(ByRef reportDocument As Object)
        'This is a coded version of the Crystal API Logon action -- modified for server!
        Dim tableLogInInfo As Object
        Dim table As Object
        Dim dbLogInfo As Object

        ' Only the file name is upper-cased, so a name ending in hpr602t.rpt also matches.
        If reportDocument.FileName.ToUpper.EndsWith("HPR602T.RPT") Then
            'SQL Server login for new report
            Dim connInfo As Object
            connInfo = crlb.newObject("CrystalDecisions.Shared.ConnectionInfo", Nothing)
            connInfo.Type = crlb.getEnumValue("CrystalDecisions.Shared.ConnectionInfoType", "CRQE")
            connInfo.ServerName = hpr5conn.source
            connInfo.IntegratedSecurity = False
            connInfo.UserID = hpr5conn.userid
            connInfo.Password = hpr5conn.pw
            connInfo.DatabaseName = hpr5conn.db

            SetConnectionToReport(reportDocument, connInfo)

            ' Leaving here skips the table and subreport loops, so SetConnectionToReport alone
            ' applies this login.
            Exit Sub
        Else

            'Access login for original reports.  Server locations should be defined with report.
            dbLogInfo = crlb.newObject("CrystalDecisions.Shared.DbConnectionAttributes", Nothing)

            tableLogInInfo = crlb.newObject("CrystalDecisions.Shared.TableLogOnInfo", Nothing)

            tableLogInInfo.ConnectionInfo.ServerName = hpr5conn.source
            tableLogInInfo.ConnectionInfo.DatabaseName = hpr5conn.db

            tableLogInInfo.ConnectionInfo.Type = crlb.getEnumValue("CrystalDecisions.Shared.ConnectionInfoType", "CRQE")

            ' An empty result or a value meaning false selects SQL authentication; any other
            ' value selects Windows.
            Dim intSecurity As String = LCase(Trim(getIniStrKey(hpr5conn.ConnStr, "Integrated Security", "")))
            ' For example, " No " is trimmed and lower-cased to "no", which selects S.
            If intSecurity = "" OrElse intSecurity = "false" OrElse intSecurity = "no" Then
                sqlAuthMode = "S"
            Else
                sqlAuthMode = "W"
            End If

            If sqlAuthMode = "W" Then
                ' Windows mode clears the user and password so that no SQL credentials are passed
                ' on.
                tableLogInInfo.ConnectionInfo.UserID = ""
                tableLogInInfo.ConnectionInfo.Password = ""
                tableLogInInfo.ConnectionInfo.IntegratedSecurity = True
            Else
                tableLogInInfo.ConnectionInfo.UserID = hpr5conn.userid
                tableLogInInfo.ConnectionInfo.Password = hpr5conn.pw
                tableLogInInfo.ConnectionInfo.IntegratedSecurity = False
            End If

            Dim crdatabase As Integer
            ' With zero data source connections, neither the logon nor the security flag is set
            ' here.
            For crdatabase = 0 To reportDocument.DataSourceConnections.Count - 1
                reportDocument.SetDatabaseLogon(tableLogInInfo.ConnectionInfo.UserID, tableLogInInfo.ConnectionInfo.Password)
                reportDocument.DataSourceConnections(crdatabase).IntegratedSecurity = tableLogInInfo.ConnectionInfo.IntegratedSecurity
            Next

            For Each table In reportDocument.Database.Tables
                logonSQLTable(table, tableLogInInfo)
            Next

            'handles subreports
            Dim rdocsr As Object

            ' A subreport's tables are reached only through its own Database, so each subreport is
            ' walked separately.
            For Each rdocsr In reportDocument.Subreports
                For Each table In rdocsr.Database.Tables
                    logonSQLTable(table, tableLogInInfo)
                Next
            Next


            'processes the rest of the reports with the new info
            SetConnectionToReport(reportDocument, tableLogInInfo.ConnectionInfo)
        End If

    End Sub
End Class
