' Six IComparer implementations sort TreeNodes by the ArticleItem held in each node's Tag: by
' subject, by post date or by author, each ascending or descending. Every Compare casts both
' arguments to TreeNode and their Tags to ArticleItem, compares one field, and in the descending
' variants negates the result. Any exception in that path, such as an argument that is not a
' TreeNode or a Tag that is not an ArticleItem, is caught and the pair is reported as equal.
Imports System.Collections

Public Class NodeComparer

    Public Class ComparerBySubjectAsc
        Implements IComparer

        ''' <summary>
        ''' String.Compare uses the current culture, and a null subject sorts before any non-null
        ''' one; a missing Tag makes the field access throw, so that node ties with everything.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

            Dim result As Integer
            Try
                Dim nodeX As TreeNode = CType(x, TreeNode)
                Dim nodeY As TreeNode = CType(y, TreeNode)
                Dim itemX As ArticleItem = CType(nodeX.Tag, ArticleItem)
                Dim itemY As ArticleItem = CType(nodeY.Tag, ArticleItem)
                result = String.Compare(itemX.subject, itemY.subject)
            Catch
                result = 0
            End Try
            Return result

        End Function

    End Class


    Public Class ComparerBySubjectDesc
        Implements IComparer

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

            Dim result As Integer
            Try
                Dim nodeX As TreeNode = CType(x, TreeNode)
                Dim nodeY As TreeNode = CType(y, TreeNode)
                Dim itemX As ArticleItem = CType(nodeX.Tag, ArticleItem)
                Dim itemY As ArticleItem = CType(nodeY.Tag, ArticleItem)
                ' Multiplying by -1 reverses the order: for subjects B and A the ascending result
                ' is positive and this one negative, so B sorts first.
                result = String.Compare(itemX.subject, itemY.subject) * -1
            Catch
                result = 0
            End Try
            Return result

        End Function

    End Class


    Public Class ComparerByPostDateAsc
        Implements IComparer

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

            Dim result As Integer
            Try
                Dim nodeX As TreeNode = CType(x, TreeNode)
                Dim nodeY As TreeNode = CType(y, TreeNode)
                Dim itemX As ArticleItem = CType(nodeX.Tag, ArticleItem)
                Dim itemY As ArticleItem = CType(nodeY.Tag, ArticleItem)
                ' DateTime.Compare orders by ticks, so the earlier post date sorts first.
                result = DateTime.Compare(itemX.postDate, itemY.postDate)
            Catch
                result = 0
            End Try
            Return result

        End Function

    End Class


    Public Class ComparerByPostDateDesc
        Implements IComparer

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

            Dim result As Integer
            Try
                Dim nodeX As TreeNode = CType(x, TreeNode)
                Dim nodeY As TreeNode = CType(y, TreeNode)
                Dim itemX As ArticleItem = CType(nodeX.Tag, ArticleItem)
                Dim itemY As ArticleItem = CType(nodeY.Tag, ArticleItem)
                ' Negated, so the most recent post date sorts first.
                result = DateTime.Compare(itemX.postDate, itemY.postDate) * -1
            Catch
                result = 0
            End Try
            Return result

        End Function

    End Class

    Public Class ComparerByAuthorAsc
        Implements IComparer

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

            Dim result As Integer
            Try
                Dim nodeX As TreeNode = CType(x, TreeNode)
                Dim nodeY As TreeNode = CType(y, TreeNode)
                Dim itemX As ArticleItem = CType(nodeX.Tag, ArticleItem)
                Dim itemY As ArticleItem = CType(nodeY.Tag, ArticleItem)
                ' Authors are compared by the full from text, under the same culture rules as the
                ' subject comparers.
                result = String.Compare(itemX.from, itemY.from)
            Catch
                result = 0
            End Try
            Return result

        End Function

    End Class


    Public Class ComparerByAuthorDesc
        Implements IComparer

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

            Dim result As Integer
            Try
                Dim nodeX As TreeNode = CType(x, TreeNode)
                Dim nodeY As TreeNode = CType(y, TreeNode)
                Dim itemX As ArticleItem = CType(nodeX.Tag, ArticleItem)
                Dim itemY As ArticleItem = CType(nodeY.Tag, ArticleItem)
                ' The negation sits inside the Try, so a failed cast yields a plain 0 rather than
                ' a flipped value.
                result = String.Compare(itemX.from, itemY.from) * -1

            Catch
                result = 0
            End Try
            Return result

        End Function

    End Class


End Class
