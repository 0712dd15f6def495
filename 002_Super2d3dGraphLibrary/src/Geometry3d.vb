''' <summary>
''' A point or direction of the X/Y/Z charts after rotation; z is the depth used to order faces.
''' </summary>
Public Structure vector
    Public x As Single
    Public y As Single
    Public z As Single

    Public Sub New(ByVal x As Single, ByVal y As Single, ByVal z As Single)
        Me.x = x : Me.y = y : Me.z = z
    End Sub

    Public Shared Operator -(ByVal a As vector, ByVal b As vector) As vector
        Return New vector(a.x - b.x, a.y - b.y, a.z - b.z)
    End Operator

    ''' <summary>Cross product, the normal of the face the two vectors span.</summary>
    Public Shared Operator *(ByVal a As vector, ByVal b As vector) As vector
        Return New vector(a.y * b.z - a.z * b.y, a.z * b.x - a.x * b.z, a.x * b.y - a.y * b.x)
    End Operator
End Structure

''' <summary>One face of a quad surface, in screen points, with its depth, colour and caption.</summary>
Public Structure quad
    Public p0, p1, p2, p3 As PointF
    Public z As Single
    Public color As Color
    Public vc As ValueCaption
End Structure

''' <summary>One face of a triangle surface.</summary>
Public Structure tri
    Public p0, p1, p2 As PointF
    Public z As Single
    Public color As Color
    Public vc As ValueCaption
End Structure
