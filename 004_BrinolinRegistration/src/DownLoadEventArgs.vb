''' <summary>
''' Carries a download progress step to event handlers. It holds the total number of files listed
''' for the update and the running count of files updated so far, both fixed by the constructor.
''' </summary>
Public Class DownLoadEventArgs
    Inherits EventArgs

    Private _NoOfDownLoadItems As Integer
    Private _iCurrentDownLoadItem As Integer


    Public Sub New(ByVal iNoOfDownLoadItems As Integer, ByVal iCurrentDownLoadItem As Integer)
        Me._iCurrentDownLoadItem = iCurrentDownLoadItem
        Me._NoOfDownLoadItems = iNoOfDownLoadItems
    End Sub

    Public ReadOnly Property NoOfDownLoadItems() As Integer
        Get
            Return _NoOfDownLoadItems
        End Get
    End Property

    Public ReadOnly Property CurrentDownLoadItemIndex() As Integer
        Get
            Return _iCurrentDownLoadItem
        End Get
    End Property


End Class
