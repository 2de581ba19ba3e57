Namespace LORVAVEX.PROCNASA.BusinessLayer

    ''' <summary>
    ''' The program's configuration: one row of an XML file, read and written through a DataSet.
    ''' A relative file name is taken from the program's folder. A missing file reads as empty.
    ''' </summary>
    Public Class CLS_Config99

        ''' <summary>
        ''' The table name, the column list in LoadXMLSchema and the value order in Save together
        ''' fix the layout of the file.
        ''' </summary>
        Private Const TABLE_NAME As String = "Configuracion"
        Private ReadOnly fileName As String
        Private data_set As DataSet

        Public EstuderConnectionString As String = String.Empty
        Public PassConnectionString As String = String.Empty
        Public SystemConnectionString As String = String.Empty
        Public ProjectName As String = String.Empty
        Public ProjectCode As Integer
        Public LicenseObjectId As String = String.Empty
        Public LicenseSerial As String = String.Empty
        Public LicenseCode As String = String.Empty
        Public CLAVE_SISTEMA As String = String.Empty

        Public CONN_STRING_SIST As String = String.Empty
        Public CONN_STRING_PASS As String = String.Empty
        Public CONN_STRING_BOOK As String = String.Empty

        Public Sub New(ByVal fileName As String)
            ' Path.Combine returns an absolute fileName unchanged, so only relative names end up
            ' in the program's folder.
            Me.fileName = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, fileName)
        End Sub

        Public Function GetFileName() As String
            Return Me.fileName
        End Function

        ''' <summary>
        ''' Gives this object the table and columns of the configuration file.
        ''' </summary>
        Public Sub LoadXMLSchema()
            ' A new DataSet is built on each call, so a repeated Read does not pile rows onto
            ' those from the previous read.
            Me.data_set = New DataSet("CONFIG")
            Dim table As DataTable = Me.data_set.Tables.Add(TABLE_NAME)
            For Each column As String In {"EstuderConnectionString", "PassConnectionString", "SystemConnectionString", "ProjectName", "ProjectCode", "LicenseObjectId", "LicenseSerial", "LicenseCode"}
                ' Every column is String, so ProjectCode is converted in Read and written back as
                ' text in Save.
                table.Columns.Add(column, GetType(String))
            Next
        End Sub

        Public Sub Read()
            If Not IO.File.Exists(Me.fileName) Then
                ' A missing file leaves every field at its current value and data_set at Nothing;
                ' Save then builds the schema itself.
                Return
            End If
            Me.LoadXMLSchema()
            Me.data_set.ReadXml(Me.fileName)
            Dim table As DataTable = Me.data_set.Tables(TABLE_NAME)
            If table.Rows.Count = 0 Then
                Return
            End If
            Dim row As DataRow = table.Rows(0)
            Me.EstuderConnectionString = row("EstuderConnectionString").ToString
            Me.PassConnectionString = row("PassConnectionString").ToString
            Me.SystemConnectionString = row("SystemConnectionString").ToString
            Me.ProjectName = row("ProjectName").ToString
            ' Val takes the leading number of the text: "12abc" gives 12, and an empty value gives
            ' 0. A value outside the Integer range makes CInt throw.
            Me.ProjectCode = CInt(Val(row("ProjectCode").ToString))
            Me.LicenseObjectId = row("LicenseObjectId").ToString
            Me.LicenseSerial = row("LicenseSerial").ToString
            Me.LicenseCode = row("LicenseCode").ToString
        End Sub

        Public Sub Save()
            If Me.data_set Is Nothing Then
                Me.LoadXMLSchema()
            End If
            Dim table As DataTable = Me.data_set.Tables(TABLE_NAME)
            ' The table is cleared first, so the file always holds exactly one row.
            table.Rows.Clear()
            ' The values must follow the column order of LoadXMLSchema, because Rows.Add fills the
            ' columns by position.
            table.Rows.Add(Me.EstuderConnectionString, Me.PassConnectionString, Me.SystemConnectionString, Me.ProjectName,
                           Me.ProjectCode.ToString, Me.LicenseObjectId, Me.LicenseSerial, Me.LicenseCode)
            Me.data_set.WriteXml(Me.fileName)
        End Sub

    End Class

End Namespace
