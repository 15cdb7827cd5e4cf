''' <summary>
''' Stores an inclusive rectangular block of grid cells, rows r1 to r2 and columns c1 to c2, which
''' the properties read and write directly. Contains is true only when both coordinates fall within
''' their bounds, ends included. For example, New(2, 4, 1, 1) contains (3, 1) but not (5, 1) or (3,
''' 2). Bounds are never reordered, so a block with r1 &gt; r2 or c1 &gt; c2 contains no cell.
''' </summary>
Class GridSelection

    Private _ir1, _ir2, _ic1, _ic2 As Integer

    Public Sub New(ByVal r1 As Integer, ByVal r2 As Integer, ByVal c1 As Integer, ByVal c2 As Integer)
        Me._ir1 = r1 : Me._ir2 = r2
        Me._ic1 = c1 : Me._ic2 = c2
    End Sub

    Public Function Contains(ByVal row As Integer, ByVal col As Integer) As Boolean
        Dim bExist As Boolean = False

        Try
            If row >= Me._ir1 And row <= Me._ir2 Then
                If col >= Me._ic1 And col <= Me._ic2 Then
                    bExist = True
                End If
            End If

            Return bExist
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    Public Property r1() As Integer
        Get
            Return Me._ir1
        End Get
        Set(ByVal Value As Integer)
            Me._ir1 = Value
        End Set
    End Property

    Public Property r2() As Integer
        Get
            Return Me._ir2
        End Get
        Set(ByVal Value As Integer)
            Me._ir2 = Value
        End Set
    End Property

    Public Property c1() As Integer
        Get
            Return Me._ic1
        End Get
        Set(ByVal Value As Integer)
            Me._ic1 = Value
        End Set
    End Property

    Public Property c2() As Integer
        Get
            Return Me._ic2
        End Get
        Set(ByVal Value As Integer)
            Me._ic2 = Value
        End Set
    End Property

End Class
