''' <summary>
''' Saves and restores a window layout: its desktop bounds, two splitter positions, five column
''' widths, the sort column and order, mode, view and location. The layout is stored as XML in a
''' "&lt;name&gt;.ColSet" file in the application directory. Load returns Nothing whether the file
''' can't be opened or its contents won't deserialize. The two comparers order ListViewItems by the
''' text of one subitem. They treat any failure as equal.
''' </summary>
<Serializable()> Public Class CPanelOptions
    Public DesktopLoc As Rectangle

    Public sp1Pos As Integer
    Public sp2Pos As Integer
    Public col1w As Integer
    Public col2w As Integer
    Public col3w As Integer
    Public col4w As Integer
    Public col5w As Integer
    Public colSort As Integer
    Public colSortMode As SortOrder
    Public Mode As Integer
    Public View As View
    Public Location As Point

    Public Sub save(ByVal name As String)
        ' FileMode.Create overwrites an existing settings file of the same name.
        Dim MyFile As New IO.FileStream(My.Application.Info.DirectoryPath & "\" & name & ".ColSet", IO.FileMode.Create)
        Dim XmlFor As New System.Xml.Serialization.XmlSerializer(GetType(CPanelOptions))

        XmlFor.Serialize(MyFile, Me)
        MyFile.Close()
    End Sub

    Public Shared Function Load(ByVal Name As String) As CPanelOptions
        Try
            Dim MyFile As New IO.FileStream(My.Application.Info.DirectoryPath & "\" & Name & ".ColSet", IO.FileMode.Open)
            Dim XmlFor As New System.Xml.Serialization.XmlSerializer(GetType(CPanelOptions))
            Try
                ' The inner Catch lets the stream still be closed when the XML is unreadable.
                Load = CType(XmlFor.Deserialize(MyFile), CPanelOptions)
            Catch
                Load = Nothing
            End Try
            MyFile.Close()
        Catch
            Load = Nothing
        End Try
    End Function


End Class
Friend Class ListViewItemAscComparer
    Implements IComparer

    ''' <summary>
    ''' Indexes SubItems, so 0 compares the item's own text; an index past the item's subitems makes
    ''' Compare return 0.
    ''' </summary>
    Public col As Integer
    Public Sub New()
        col = 0
    End Sub
    Public Sub New(ByVal column As Integer)
        col = column
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Try
            Return [String].Compare(DirectCast(x, ListViewItem).SubItems(col).Text, DirectCast(y, ListViewItem).SubItems(col).Text)
        Catch e As Exception
            Return 0
        End Try
    End Function

End Class

Friend Class ListViewItemDesComparer
    Implements IComparer


    Public col As Integer
    Public Sub New()
        col = 0
    End Sub
    Public Sub New(ByVal column As Integer)
        col = column
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Try
            ' Swapping x and y reverses the ascending order: for "a" and "b" the result is
            ' positive, so "b" sorts first.
            Return [String].Compare(DirectCast(y, ListViewItem).SubItems(col).Text, DirectCast(x, ListViewItem).SubItems(col).Text)
        Catch e As Exception
            Return 0
        End Try
    End Function
End Class
