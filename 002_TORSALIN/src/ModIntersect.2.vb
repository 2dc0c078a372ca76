Partial Public Module ModIntersect

    Partial Public Structure SegmentoIntersezione
        ''' <summary>Vero se il segmento nasce dalla faccia f (come FaceA o FaceB).</summary>
        Public Function AppartieneAFaccia(f As Faccia3D) As Boolean
            Return f IsNot Nothing AndAlso (FaceA Is f OrElse FaceB Is f)
        End Function

        ''' <summary>Vero per il marcatore complanare di una coppia di facce di cui f fa parte.</summary>
        Public Function StessoPianoFaccia(f As Faccia3D) As Boolean
            Return IsCoplanare AndAlso AppartieneAFaccia(f)
        End Function

        ''' <summary>
        ''' Chiave del poligono di provenienza: la coppia di facce che ha dato il segmento; vuota se
        ''' una delle due manca.
        ''' </summary>
        Public ReadOnly Property ShapeKey As String
            Get
                If FaceA Is Nothing OrElse FaceB Is Nothing Then Return ""
                Return Runtime.CompilerServices.RuntimeHelpers.GetHashCode(FaceA) & "|" & Runtime.CompilerServices.RuntimeHelpers.GetHashCode(FaceB)
            End Get
        End Property
    End Structure

End Module
