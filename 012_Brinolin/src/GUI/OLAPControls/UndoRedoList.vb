Imports Brinolin.OLAP.Data
Namespace GUI.OLAPControls
''' <summary>
''' History of OLAPData steps with a pointer to the current one. Entries after the pointer are the
''' redo steps.
''' </summary>
Public Class UndoRedoList
    Inherits ArrayList

    ''' <summary>
    ''' Index of the current step. It is also 0 when the list is empty, so 0 does not prove an entry
    ''' exists.
    ''' </summary>
    Private _iBufferPointer As Integer

    Public Sub New()
        MyBase.New()
        _iBufferPointer = 0
    End Sub

    Public Shadows Sub Reset()
        Try
            MyBase.Clear()
            _iBufferPointer = 0
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Matches by reference (Is), not by content, and returns Nothing when no match is found.
    ''' </summary>
    Public Function GetBuffer(ByVal od As OLAPData) As UndoRedoItem
        Dim urd As UndoRedoItem
        Dim bFound As Boolean = False

        For Each urd In Me
            If urd.OLAPData Is od Then
                bFound = True
                Exit For
            End If
        Next

        If bFound = True Then
            Return urd
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Forward history is cut first. For example, with 5 entries and the pointer at 2, entries 4
    ''' and 3 are removed and the new step lands at index 3.
    ''' </summary>
    Public Shadows Sub Add(ByVal od As OLAPData)
        'Check if buffer pointer is at the latest buffer and future history needs to be deleted
        Try
            Dim i As Integer

            'Always remove forward history when adding a new step to the undo redo stack!!
            For i = Me.Count - 1 To Me._iBufferPointer + 1 Step -1
                MyBase.RemoveAt(i)
            Next

            'Add buffer to array and set buffer pointer to last position in array
            If _iBufferPointer <> 0 Then
                Dim currentOlapData As OLAPData

                currentOlapData = Me.Item(Me._iBufferPointer)

                If OLAP.Data.MDXBuilder.GetMDX(od, True) <> OLAP.Data.MDXBuilder.GetMDX(currentOlapData, True) Then
                    MyBase.Add(od)
                    _iBufferPointer = Me.Count - 1
                End If
            Else
                MyBase.Add(od)
                _iBufferPointer = Me.Count - 1
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the pointer back one step and returns GetOLAPDataCopy of that step.
    ''' </summary>
    Public Function Undo() As OLAPData
        Dim od As OLAPData

        Try
            'If previous buffer exists, set buffer pointer to previous buffer and return it
            If Me.CanUndo Then
                _iBufferPointer -= 1
                od = Me.Item(_iBufferPointer)
            End If

            Return od.GetOLAPDataCopy
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Sets the pointer to any existing step, given as a zero-based index. An out-of-range step
    ''' leaves the pointer unchanged.
    ''' </summary>
    Public Function UndoRedoToStep(ByVal currentStep As Integer) As OLAPData
        Dim od As OLAPData

        Try
            'If the step exists, set buffer pointer to that step and return it
            If currentStep >= 0 And currentStep < Me.Count Then
                _iBufferPointer = currentStep
                od = Me.Item(_iBufferPointer)
            End If

            Return od.GetOLAPDataCopy

        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    Public Function Redo() As OLAPData
        Dim od As OLAPData

        Try
            'If next buffer is available, set buffer pointer to next and return buffer
            If Me.CanRedo Then
                _iBufferPointer += 1
                od = Me.Item(_iBufferPointer)
            End If

            Return od.GetOLAPDataCopy
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    Public Function CanUndo() As Boolean
        Try
            'If there are previous buffers then you can return to it so return true
            If _iBufferPointer > 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' For an empty list Count - 1 is -1, so this is False.
    ''' </summary>
    Public Function CanRedo() As Boolean
        Try
            'If there are future buffers then you can repeat those so return true
            If _iBufferPointer < Me.Count - 1 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try

    End Function

    ''' <summary>
    ''' The setter does no range check, so a value outside 0 to Count - 1 is kept as given.
    ''' </summary>
    Public Property BufferPointer() As Integer
        Get
            Return _iBufferPointer
        End Get
        Set(ByVal Value As Integer)
            _iBufferPointer = Value
        End Set
    End Property

End Class
End Namespace
