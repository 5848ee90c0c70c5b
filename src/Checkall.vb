' Checks whether two assembly occurrences meet an interference body through threaded faces, and
' whether those threads form a mating pair. Cylindrical faces of the body are gathered. Each
' occurrence's first surface body is then searched for a face with the same InternalName that has
' ThreadInfos, and the two found threads are compared.
Imports Inventor

Public Class Checkall
    Public Shared Function GetThreadInterference(ByVal oBody As SurfaceBody, ByVal oOcc1 As ComponentOccurrence, ByVal oOcc2 As ComponentOccurrence) As ArrayList
        Dim Ha1 As Boolean = False
        Dim isMatchingPair As Boolean = False
        Dim hasThread As Boolean = False

        Dim FaceCollection As FaceCollection = Globals.g_inventorApplication.TransientObjects.CreateFaceCollection()
        Dim face As Face

        For Each face In oBody.Faces
            If face.SurfaceType = SurfaceTypeEnum.kCylinderSurface Then
                FaceCollection.Add(face)
            End If
        Next

        Dim Face1 As Face = Nothing
        Dim Face2 As Face = Nothing

        ' Only SurfaceBodies(1) is searched, and the search stops at the first threaded match.
        For Each face In oOcc1.SurfaceBodies(1).Faces
            For Each overlapFace As Face In FaceCollection
                If face.InternalName = overlapFace.InternalName Then
                    If face.ThreadInfos IsNot Nothing Then
                        Face1 = face
                        Exit For
                    End If
                End If
            Next
            If Face1 IsNot Nothing Then Exit For
        Next

        For Each face In oOcc2.SurfaceBodies(1).Faces
            For Each overlapFace As Face In FaceCollection
                If face.InternalName = overlapFace.InternalName Then
                    If face.ThreadInfos IsNot Nothing Then
                        Face2 = face
                        Exit For
                    End If
                End If
            Next
            If Face2 IsNot Nothing Then Exit For
        Next

        ' One threaded side is enough for hasThread, but matching needs both faces.
        If Face1 IsNot Nothing Or Face2 IsNot Nothing Then hasThread = True
        If Face1 IsNot Nothing And Face2 IsNot Nothing Then
            ' Only the first thread entry on each face is compared, read late-bound through
            ' Object.
            Dim ThreadInfos1 As Object = Face1.ThreadInfos.Item(1)
            Dim ThreadInfos2 As Object = Face2.ThreadInfos.Item(1)
            ' VB's And binds tighter than Or, so exactly one thread must be internal, for example
            ' a tapped hole against an external bolt thread.
            If ThreadInfos1.Internal = False And ThreadInfos2.Internal = True Or ThreadInfos1.Internal = True And ThreadInfos2.Internal = False Then
                If ThreadInfos1.ThreadDesignation = ThreadInfos2.ThreadDesignation Then
                    If ThreadInfos1.RightHanded = ThreadInfos2.RightHanded Then
                        isMatchingPair = True
                    End If
                End If
            End If
        End If

        ' Callers read by position: index 0 holds hasThread and index 1 holds isMatchingPair.
        Dim anyList As ArrayList = New ArrayList()
        anyList.Add(hasThread)
        anyList.Add(isMatchingPair)

        Return anyList

    End Function

End Class
