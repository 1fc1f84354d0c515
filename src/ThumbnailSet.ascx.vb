' Builds a thumbnail gallery as a user control. On PreRender it reads the file names from a
' thumbnail folder and a full-size image folder. It keeps each thumbnail whose exact name also
' appears among the full-size images, and lays these out as linked images in a table of
' ColumnsPerRow columns. Every setting lives in ViewState behind a public property, and each
' getter supplies its own default. ReadFileNames fills the two list fields, PreRender then reads
' them, and Disposed clears them.
Imports System.Web.UI.WebControls

<System.Web.UI.ToolboxData("<{0}:ThumbnailSet runat=""server""> </{0}:ThumbnailSet>"), _
    System.ComponentModel.DefaultProperty("StartTitle")> _
<System.Web.AspNetHostingPermission(System.Security.Permissions.SecurityAction.Demand, Level:=System.Web.AspNetHostingPermissionLevel.Minimal)> _
<System.Web.AspNetHostingPermission(System.Security.Permissions.SecurityAction.InheritanceDemand, Level:=System.Web.AspNetHostingPermissionLevel.Minimal)> _
Public Class ThumbnailSet
    Inherits System.Web.UI.UserControl

    ''' <summary>
    ''' Both lists stay Nothing until PreRender fills them, and stay empty if the matching folder
    ''' does not exist.
    ''' </summary>
    Private thumbFiles As List(Of String) = Nothing
    Private imgFiles As List(Of String) = Nothing

    ''' <summary>
    ''' These controls come from the markup. The title setters write straight into the labels, and
    ''' the cell spacing and padding accessors read from and write to ThumbTable directly.
    ''' </summary>
    Protected WithEvents ThumbRootTable As Global.System.Web.UI.HtmlControls.HtmlTable
    Protected WithEvents StartTitleLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents EndTitleLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents ThumbTable As Global.System.Web.UI.WebControls.Table

    <System.ComponentModel.Bindable(True), System.ComponentModel.Category("Appearance"), System.ComponentModel.Localizable(True)> _
    <System.ComponentModel.Description("The first title of the thumbnail set.")> _
    <System.ComponentModel.DefaultValue("")> _
    Public Overridable Property StartTitle() As String
        Get
            ' CStr of a missing ViewState entry gives Nothing, which the getter turns into an
            ' empty string; the getter reads ViewState, not the label.
            Dim s As String = CStr(ViewState("StartTitle"))
            If s Is Nothing Then
                Return String.Empty
            Else
                Return s
            End If
        End Get
        Set(ByVal Value As String)
            ViewState("StartTitle") = Value
            ' The value is stored for the getter and also pushed into the label, so the title
            ' renders with no separate binding step.
            StartTitleLabel.Text = Value
        End Set
    End Property

    <System.ComponentModel.Bindable(True), System.ComponentModel.Category("Appearance"), System.ComponentModel.Localizable(True)> _
    <System.ComponentModel.Description("The second title of the thumbnail set.")> _
    <System.ComponentModel.DefaultValue("")> _
    Public Overridable Property EndTitle() As String
        Get
            Dim s As String = CStr(ViewState("EndTitle"))
            If s Is Nothing Then
                Return String.Empty
            Else
                Return s
            End If
        End Get
        Set(ByVal Value As String)
            ViewState("EndTitle") = Value
            EndTitleLabel.Text = Value
        End Set
    End Property

    <System.ComponentModel.Bindable(True), System.ComponentModel.Category("Appearance"), System.ComponentModel.Localizable(True)> _
    <System.ComponentModel.Description("Number of columns in one thumbnail row.")> _
    <System.ComponentModel.DefaultValue("")> _
    Public Overridable Property ColumnsPerRow() As Integer
        Get
            ' It is read as Object so an unset entry can be told apart from zero; unset means
            ' three columns.
            Dim i As Object = ViewState("ColumnsPerRow")
            If i Is Nothing Then
                Return 3
            Else
                Return CInt(i)
            End If
        End Get
        Set(ByVal Value As Integer)
            ViewState("ColumnsPerRow") = Value
        End Set
    End Property

    <System.ComponentModel.Bindable(True), System.ComponentModel.Category("Appearance"), System.ComponentModel.Localizable(True)> _
        <System.ComponentModel.Description("Spacing of cells in the thumbnail table.")> _
    <System.ComponentModel.DefaultValue("")> _
    Public Overridable Property ThumbCellSpacing() As Integer
        Get
            Dim s As Object = ViewState("ThumbCellSpacing")
            If s Is Nothing Then
                ' When never set, the getter reports the spacing the table already has, so reading
                ' it leaves the markup's setting unchanged.
                Return ThumbTable.CellSpacing
            Else
                Return CInt(s)
            End If
        End Get
        Set(ByVal Value As Integer)
            ViewState("ThumbCellSpacing") = Value
            ThumbTable.CellSpacing = Value
        End Set
    End Property

    <System.ComponentModel.Bindable(True), System.ComponentModel.Category("Appearance"), System.ComponentModel.Localizable(True)> _
        <System.ComponentModel.Description("Padding of cells in the thumbnail table.")> _
    <System.ComponentModel.DefaultValue("")> _
    Public Overridable Property ThumbCellPadding() As Integer
        Get
            Dim s As Object = ViewState("ThumbCellPadding")
            If s Is Nothing Then
                ' Same fallback as ThumbCellSpacing: unset reads the table's own padding.
                Return ThumbTable.CellPadding
            Else
                Return CInt(s)
            End If
        End Get
        Set(ByVal Value As Integer)
            ViewState("ThumbCellPadding") = Value
            ThumbTable.CellPadding = Value
        End Set
    End Property

    <System.ComponentModel.Bindable(True), System.ComponentModel.Category("Behavior"), System.ComponentModel.Localizable(True)> _
    <System.ComponentModel.Description("The directory where the thumbnails live.")> _
    <System.ComponentModel.DefaultValue("")> _
    Public Overridable Property ThumbSrc() As String
        Get
            Dim s As String = CStr(ViewState("ThumbSrc"))
            If s Is Nothing Then
                Return String.Empty
            Else
                Return s
            End If
        End Get
        Set(ByVal Value As String)
            ViewState("ThumbSrc") = Value
        End Set
    End Property

    <System.ComponentModel.Bindable(True), System.ComponentModel.Category("Behavior"), System.ComponentModel.Localizable(True)> _
   <System.ComponentModel.Description("Wildcard pattern for thumbnail filenames (*.jpg, for example).")> _
   <System.ComponentModel.DefaultValue("")> _
   Public Overridable Property ThumbFilePattern() As String
        Get
            Dim s As String = CStr(ViewState("ThumbFilePattern"))
            If s Is Nothing Then
                ' An unset pattern matches every file in the folder.
                Return "*"
            Else
                Return s
            End If
        End Get
        Set(ByVal Value As String)
            ViewState("ThumbFilePattern") = Value
        End Set
    End Property

    <System.ComponentModel.Bindable(True), System.ComponentModel.Category("Behavior"), System.ComponentModel.Localizable(True)> _
         <System.ComponentModel.Description("The directory where the full-size images live.")> _
         <System.ComponentModel.DefaultValue("")> _
         Public Overridable Property ImgSrc() As String
        Get
            Dim s As String = CStr(ViewState("ImgSrc"))
            If s Is Nothing Then
                Return String.Empty
            Else
                Return s
            End If
        End Get
        Set(ByVal Value As String)
            ViewState("ImgSrc") = Value
        End Set
    End Property

    <System.ComponentModel.Bindable(True), System.ComponentModel.Category("Behavior"), System.ComponentModel.Localizable(True)> _
   <System.ComponentModel.Description("Wildcard pattern for full-size image filenames (*.jpg, for example).")> _
   <System.ComponentModel.DefaultValue("")> _
   Public Overridable Property ImgFilePattern() As String
        Get
            Dim s As String = CStr(ViewState("ImgFilePattern"))
            If s Is Nothing Then
                Return "*"
            Else
                Return s
            End If
        End Get
        Set(ByVal Value As String)
            ViewState("ImgFilePattern") = Value
        End Set
    End Property

    <System.ComponentModel.Bindable(True), System.ComponentModel.Category("Behavior"), System.ComponentModel.Localizable(True)> _
    <System.ComponentModel.Description("Comma-separated list of filenames to exclude from the thumb table.")> _
    <System.ComponentModel.DefaultValue("")> _
    Public Overridable Property ExcludeNames() As String
        Get
            Dim s As String = CStr(ViewState("ExcludeNames"))
            If s Is Nothing Then
                ' Unset gives the one-entry list containing "*". Entries are compared as whole
                ' names rather than as wildcards.
                Return "*"
            Else
                Return s
            End If
        End Get
        Set(ByVal Value As String)
            ViewState("ExcludeNames") = Value
        End Set
    End Property

    ''' <summary>
    ''' Appends the names of files in the mapped folder that match the pattern and are not in the
    ''' exclusion list. The list is passed ByRef, so a Nothing field is replaced by a new list that
    ''' the caller then holds. A missing folder leaves that list empty rather than Nothing, which
    ''' PreRender relies on.
    ''' </summary>
    Protected Sub ReadFileNames(ByVal dir As String, ByVal pattern As String, ByVal toExclude As String, ByRef l As List(Of String))
        Dim d As New IO.DirectoryInfo(Server.MapPath(dir))
        If l Is Nothing Then
            l = New List(Of String)
        End If
        If d.Exists Then
            ' Entries are split on commas without trimming. So "a.jpg, b.jpg" excludes a.jpg and "
            ' b.jpg" with its leading space. The IndexOf match is exact and case-sensitive.
            Dim xList As New List(Of String)(toExclude.Split(","c))
            For Each fi As IO.FileInfo In d.GetFiles(pattern)
                If xList.IndexOf(fi.Name) = -1 Then
                    l.Add(fi.Name)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Runs after Load and postback events, so property values set during them are used when the
    ''' table is built. The same ExcludeNames applies to both folders.
    ''' </summary>
    Protected Sub Page_PreRender(ByVal sender As Object, ByVal e As EventArgs)
        ReadFileNames(ThumbSrc, ThumbFilePattern, ExcludeNames, thumbFiles)
        ReadFileNames(ImgSrc, ImgFilePattern, ExcludeNames, imgFiles)

        ' count in how many columns we currently are
        Dim columnCount As Integer = ColumnsPerRow
        ' Starting columnCount at ColumnsPerRow and rowCount at -1 makes the first matching file
        ' open row 0. For example, with three columns and seven matches, rows 0, 1 and 2 get 3, 3
        ' and 1 cells. A ColumnsPerRow of zero or less puts every image in its own row.
        Dim rowCount As Integer = -1

        ' Table order follows the thumbnail list's order, and thumbnails without a same-named
        ' full-size file get no cell.
        For Each s As String In thumbFiles
            ' take only files that have also a full-size image
            If imgFiles.IndexOf(s) >= 0 Then
                ' if too many columns, create a new row
                If columnCount >= ColumnsPerRow Then
                    ThumbTable.Rows.Add(New TableRow)
                    rowCount += 1
                    columnCount = 0
                End If

                ' create a link with the thumb image url and add it to the list
                Dim h As New HyperLink
                ' The folder strings that were passed to MapPath are reused here as URL prefixes,
                ' joined to the name by one slash. Each thumbnail links to the full-size file of
                ' the same name.
                h.ImageUrl = ThumbSrc & "/" & s
                h.NavigateUrl = ImgSrc & "/" & s
                ' The new cell lands at index columnCount, because the current row already holds
                ' exactly columnCount cells.
                ThumbTable.Rows(rowCount).Cells.Add(New TableCell)
                ThumbTable.Rows(rowCount).Cells(columnCount).Controls.Add(h)
                columnCount += 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Drops the file lists when the control is disposed.
    ''' </summary>
    Protected Sub Page_Dispose() Handles Me.Disposed
        thumbFiles = Nothing
        imgFiles = Nothing
    End Sub

    ''' <summary>
    ''' Nothing happens on Load; the table is built in PreRender instead.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
    End Sub
End Class
