' NUnit tests pin down how TimeRange behaves for intersection, equality and ordering operators,
' enclosure, overlap, and the leading and trailing pieces left outside an intersection. Each test
' fixes a reference range from 12:00 to 14:00 on one day. It then reassigns a second range through
' a series of cases: identical, touching at a boundary, disjoint, crossing one boundary, inside,
' and covering. A shared boundary instant never counts as shared time, so ranges that only touch
' neither overlap nor intersect with positive length. Several cases compare against Nothing to fix
' how the operators handle null.
Imports ObdeRa.common
Imports NUnit.Framework

<TestFixture()> _
Public Class TimeRangeTest

    ''' <summary>
    ''' Every call must return a TimeRange object, even for disjoint or touching input, because Span
    ''' is read without a null check. No intersection is signalled by a zero span rather than by
    ''' Nothing.
    ''' </summary>
    <Test()> _
    Public Sub intersectedRangeTest()
        Dim range1 As TimeRange
        Dim range2 As TimeRange
        Dim intersection2 As TimeRange

        range1 = New TimeRange(New DateTime(2008, 2, 2, 12, 0, 0), New DateTime(2008, 2, 2, 14, 0, 0))

        range2 = New TimeRange(New DateTime(2008, 2, 2, 11, 0, 0), New DateTime(2008, 2, 2, 13, 0, 0))
        ' 11:00–13:00 against 12:00–14:00 keeps the later start and the earlier end, giving
        ' 12:00–13:00, which must compare equal through the = operator.
        intersection2 = range1.intersectedRange(range2)
        Assert.IsTrue(New TimeRange(New DateTime(2008, 2, 2, 12, 0, 0), New DateTime(2008, 2, 2, 13, 0, 0)) = intersection2, _
            "expected that both ranges are equal")

        ' Ends one minute before range1 starts, so the ranges are disjoint and the result has zero
        ' length.
        range2 = New TimeRange(New DateTime(2008, 2, 2, 10, 0, 0), New DateTime(2008, 2, 2, 11, 59, 0))
        intersection2 = range1.intersectedRange(range2)
        Assert.IsTrue(intersection2.Span.TotalSeconds = 0.0, _
            "expected no intersection is true")

        ' Meeting only at 12:00 shares a single instant, which also yields zero seconds.
        range2 = New TimeRange(New DateTime(2008, 2, 2, 10, 0, 0), New DateTime(2008, 2, 2, 12, 0, 0))
        intersection2 = range1.intersectedRange(range2)
        Assert.IsTrue(intersection2.Span.TotalSeconds = 0.0, _
            "expected no intersection is true")

        range2 = New TimeRange(New DateTime(2008, 2, 2, 14, 1, 0), New DateTime(2008, 2, 2, 16, 0, 0))
        intersection2 = range1.intersectedRange(range2)
        Assert.IsTrue(intersection2.Span.TotalSeconds = 0.0, _
            "expected no intersection is true")

        ' Covering range1 on both sides returns all of range1's two hours.
        range2 = New TimeRange(New DateTime(2008, 2, 2, 11, 0, 0), New DateTime(2008, 2, 2, 15, 0, 0))
        intersection2 = range1.intersectedRange(range2)
        Assert.IsTrue(intersection2.Span.TotalHours = 2, _
            "expected intersection of 2 hours is true")

        ' Lying inside range1, the second range is its own intersection, 30 minutes.
        range2 = New TimeRange(New DateTime(2008, 2, 2, 13, 0, 0), New DateTime(2008, 2, 2, 13, 30, 0))
        intersection2 = range1.intersectedRange(range2)
        Assert.IsTrue(intersection2.Span.TotalMinutes = 30, _
            "expected intersection of 30 minutes is true")

        range2 = New TimeRange(New DateTime(2008, 2, 2, 13, 0, 0), New DateTime(2008, 2, 2, 15, 0, 0))
        intersection2 = range1.intersectedRange(range2)
        Assert.IsTrue(intersection2.Span.TotalHours = 1, _
            "expected intersection of 1 hour is true")
    End Sub

    ''' <summary>
    ''' Equality is by value, so two separately built ranges with the same start and end are equal.
    ''' A different start alone breaks equality, and comparing with Nothing gives unequal rather
    ''' than an exception. In every case here &lt;&gt; is the negation of =.
    ''' </summary>
    <Test()> _
    Public Sub equalTest()
        Dim range1 As TimeRange
        Dim range2 As TimeRange

        range1 = New TimeRange(New DateTime(2008, 2, 2, 12, 0, 0), New DateTime(2008, 2, 2, 14, 0, 0))

        range2 = New TimeRange(New DateTime(2008, 2, 2, 12, 0, 0), New DateTime(2008, 2, 2, 14, 0, 0))
        Assert.IsTrue(range1 = range2, _
            "expected that ranges are equal is true")
        Assert.IsFalse(range1 <> range2, _
            "expected that ranges are equal is false")

        range2 = New TimeRange(New DateTime(2008, 2, 2, 11, 0, 0), New DateTime(2008, 2, 2, 14, 0, 0))
        Assert.IsTrue(range1 <> range2, _
            "expected that ranges are not equal is true")
        Assert.IsFalse(range1 = range2, _
            "expected that ranges are equal is false")

        range2 = Nothing
        Assert.IsTrue(range1 <> range2, _
            "expected that ranges are not equal is true")
        Assert.IsFalse(range1 = range2, _
            "expected that ranges are equal is false")
    End Sub

    ''' <summary>
    ''' &gt; and &lt; only order ranges that do not overlap. range1 &gt; range2 holds when range2
    ''' (11:00–11:30) ends before range1 (12:00–14:00) starts. Identical or partly overlapping
    ''' ranges are neither bigger nor smaller.
    ''' </summary>
    <Test()> _
    Public Sub smallerBiggerTest()
        Dim range1 As TimeRange
        Dim range2 As TimeRange

        range1 = New TimeRange(New DateTime(2008, 2, 2, 12, 0, 0), _
                        New DateTime(2008, 2, 2, 14, 0, 0))

        range2 = New TimeRange(New DateTime(2008, 2, 2, 12, 0, 0), _
                        New DateTime(2008, 2, 2, 14, 0, 0))
        Assert.IsFalse(range1 > range2, _
            "expected that range1 bigger than range2 is false")
        Assert.IsFalse(range1 < range2, _
            "expected that range1 smaller than range2 is false")

        range2 = New TimeRange(New DateTime(2008, 2, 2, 11, 0, 0), _
                        New DateTime(2008, 2, 2, 13, 0, 0))
        Assert.IsFalse(range1 > range2, _
            "expected that range1 bigger than range2 is false")
        Assert.IsFalse(range1 < range2, _
            "expected that range1 smaller than range2 is false")

        range2 = New TimeRange(New DateTime(2008, 2, 2, 11, 0, 0), _
                        New DateTime(2008, 2, 2, 11, 30, 0))
        Assert.IsTrue(range1 > range2, _
            "expected that range1 bigger than range2 is true")
        Assert.IsFalse(range1 < range2, _
            "expected that range1 smaller than range2 is false")

        ' A non-null range counts as bigger than Nothing and not smaller.
        range2 = Nothing
        Assert.IsTrue(range1 > range2, _
            "expected that range1 bigger than range2 is true")
        Assert.IsFalse(range1 < range2, _
            "expected that range1 smaller than range2 is false")
    End Sub

    ''' <summary>
    ''' &gt;= and &lt;= are not &gt; or = combined, since identical ranges fail both. &gt;= holds
    ''' when range2 ends exactly at range1's start (11:00–12:00), and &lt;= when range2 starts
    ''' exactly at range1's end (14:00–15:00). Partly overlapping ranges satisfy neither.
    ''' </summary>
    <Test()> _
    Public Sub smallerEqualTest()
        Dim range1 As TimeRange
        Dim range2 As TimeRange

        range1 = New TimeRange(New DateTime(2008, 2, 2, 12, 0, 0), _
                        New DateTime(2008, 2, 2, 14, 0, 0))

        range2 = New TimeRange(New DateTime(2008, 2, 2, 12, 0, 0), _
                        New DateTime(2008, 2, 2, 14, 0, 0))
        Assert.IsFalse(range1 >= range2, _
            "expected that range1 bigger equal than range2 is false")
        Assert.IsFalse(range1 <= range2, _
            "expected that range1 smaller equal than range2 is false")

        range2 = New TimeRange(New DateTime(2008, 2, 2, 11, 0, 0), _
                        New DateTime(2008, 2, 2, 12, 0, 0))
        Assert.IsTrue(range1 >= range2, _
            "expected that range1 bigger equal than range2 is true")
        Assert.IsFalse(range1 <= range2, _
            "expected that range1 smaller equal than range2 is false")

        range2 = New TimeRange(New DateTime(2008, 2, 2, 14, 0, 0), _
                        New DateTime(2008, 2, 2, 15, 0, 0))
        Assert.IsFalse(range1 >= range2, _
            "expected that range1 bigger equal than range2 is false")
        Assert.IsTrue(range1 <= range2, _
            "expected that range1 smaller equal than range2 is true")

        range2 = New TimeRange(New DateTime(2008, 2, 2, 13, 0, 0), _
                        New DateTime(2008, 2, 2, 15, 0, 0))
        Assert.IsFalse(range1 >= range2, _
            "expected that range1 bigger equal than range2 is false")
        Assert.IsFalse(range1 <= range2, _
            "expected that range1 smaller equal than range2 is false")

        ' Against Nothing, >= is true and <= is false, matching the results of > and <.
        range2 = Nothing
        Assert.IsTrue(range1 >= range2, _
            "expected that range1 bigger equal than range2 is true")
        Assert.IsFalse(range1 <= range2, _
            "expected that range1 smaller equal than range2 is false")

        ' With both operands Nothing, both operators must return false and must not throw on the
        ' Nothing left operand.
        range1 = Nothing
        range2 = Nothing
        Assert.IsFalse(range1 >= range2, _
            "expected that range1 bigger equal than range2 is true")
        Assert.IsFalse(range1 <= range2, _
            "expected that range1 smaller equal than range2 is true")
    End Sub

    <Test()> _
    Public Sub isSplittingWithTest()
        Dim range1 As TimeRange
        Dim range2 As TimeRange

        ' isEnclosing is true when range2 is equal to range1 or lies inside it. It is false when range2
        ' crosses a boundary of range1, covers it on both sides, or only touches it.
        range1 = New TimeRange(New DateTime(2008, 2, 2, 12, 0, 0), New DateTime(2008, 2, 2, 14, 0, 0))

        range2 = New TimeRange(New DateTime(2008, 2, 2, 12, 0, 0), New DateTime(2008, 2, 2, 14, 0, 0))
        Assert.IsTrue(range1.isEnclosing(range2), "expected that range1 encloses range2")

        range2 = New TimeRange(New DateTime(2008, 2, 2, 11, 0, 0), New DateTime(2008, 2, 2, 12, 0, 0))
        Assert.IsFalse(range1.isEnclosing(range2), "expected that range1 does not enclose range2")

        range2 = New TimeRange(New DateTime(2008, 2, 2, 11, 0, 0), New DateTime(2008, 2, 2, 12, 30, 0))
        Assert.IsFalse(range1.isEnclosing(range2), "expected that range1 does not enclose range2")

        range2 = New TimeRange(New DateTime(2008, 2, 2, 13, 0, 0), New DateTime(2008, 2, 2, 15, 0, 0))
        Assert.IsFalse(range1.isEnclosing(range2), "expected that range1 does not enclose range2")

        ' 12:30–13:00 lies strictly inside range1, the only true case here besides equality.
        range2 = New TimeRange(New DateTime(2008, 2, 2, 12, 30, 0), New DateTime(2008, 2, 2, 13, 0, 0))
        Assert.IsTrue(range1.isEnclosing(range2), "expected that range1 encloses range2")

        range2 = New TimeRange(New DateTime(2008, 2, 2, 11, 0, 0), New DateTime(2008, 2, 2, 15, 0, 0))
        Assert.IsFalse(range1.isEnclosing(range2), "expected that range1 does not enclose range2")
    End Sub

    ''' <summary>
    ''' Overlap needs a shared stretch of positive length. Identical, contained and partly crossing
    ''' ranges overlap, while ranges that meet only at 12:00 or 14:00 do not.
    ''' </summary>
    <Test()> _
    Public Sub isOverlapping()
        Dim range1 As TimeRange
        Dim range2 As TimeRange

        range1 = New TimeRange(New DateTime(2008, 2, 2, 12, 0, 0), New DateTime(2008, 2, 2, 14, 0, 0))

        range2 = New TimeRange(New DateTime(2008, 2, 2, 12, 0, 0), New DateTime(2008, 2, 2, 14, 0, 0))
        Assert.IsTrue(range1.isOverlapping(range2), "expected overlapping")

        range2 = New TimeRange(New DateTime(2008, 2, 2, 11, 0, 0), New DateTime(2008, 2, 2, 12, 0, 0))
        Assert.IsFalse(range1.isOverlapping(range2), "expected no overlapping")

        range2 = New TimeRange(New DateTime(2008, 2, 2, 12, 10, 0), New DateTime(2008, 2, 2, 12, 20, 0))
        Assert.IsTrue(range1.isOverlapping(range2), "expected overlapping")

        range2 = New TimeRange(New DateTime(2008, 2, 2, 11, 0, 0), New DateTime(2008, 2, 2, 13, 0, 0))
        Assert.IsTrue(range1.isOverlapping(range2), "expected overlapping")

        range2 = New TimeRange(New DateTime(2008, 2, 2, 13, 0, 0), New DateTime(2008, 2, 2, 15, 0, 0))
        Assert.IsTrue(range1.isOverlapping(range2), "expected overlapping")

        range2 = New TimeRange(New DateTime(2008, 2, 2, 14, 0, 0), New DateTime(2008, 2, 2, 15, 0, 0))
        Assert.IsFalse(range1.isOverlapping(range2), "expected no overlapping")
    End Sub

    ''' <summary>
    ''' The receiver is range2 and the argument is range1, so the result is the part of range2
    ''' before range1 begins. It is returned only when the two ranges actually overlap; otherwise
    ''' Nothing is expected.
    ''' </summary>
    <Test()> _
    Public Sub leadingRangeOfIntersectionToTest()
        Dim range1 As TimeRange
        Dim range2 As TimeRange
        Dim leadingOutOfIntersection As TimeRange

        range1 = New TimeRange(New DateTime(2008, 2, 2, 12, 0, 0), New DateTime(2008, 2, 2, 14, 0, 0))

        range2 = New TimeRange(New DateTime(2008, 2, 2, 12, 0, 0), New DateTime(2008, 2, 2, 14, 0, 0))
        leadingOutOfIntersection = range2.leadingRangeOutOfIntersectionTo(range1)
        Assert.IsTrue(leadingOutOfIntersection Is Nothing, "expected no leading time range")

        ' Nothing stands for no leading part.
        range2 = New TimeRange(New DateTime(2008, 2, 2, 11, 0, 0), New DateTime(2008, 2, 2, 13, 0, 0))
        leadingOutOfIntersection = range2.leadingRangeOutOfIntersectionTo(range1)
        ' 11:00–13:00 starts an hour before 12:00, leaving a leading piece, so the returned span
        ' must be positive.
        Assert.IsTrue(leadingOutOfIntersection.Span.TotalSeconds > 0.0, "expected leading time range")

        range2 = New TimeRange(New DateTime(2008, 2, 2, 12, 10, 0), New DateTime(2008, 2, 2, 13, 30, 0))
        leadingOutOfIntersection = range2.leadingRangeOutOfIntersectionTo(range1)
        Assert.IsTrue(leadingOutOfIntersection Is Nothing, "expected no leading time range")

        ' 11:00–12:00 lies wholly before range1 yet still yields Nothing, because touching at
        ' 12:00 is no intersection.
        range2 = New TimeRange(New DateTime(2008, 2, 2, 11, 0, 0), New DateTime(2008, 2, 2, 12, 0, 0))
        leadingOutOfIntersection = range2.leadingRangeOutOfIntersectionTo(range1)
        Assert.IsTrue(leadingOutOfIntersection Is Nothing, "expected no leading time range")

        ' Starting inside range1 at 13:00 leaves nothing ahead of it.
        range2 = New TimeRange(New DateTime(2008, 2, 2, 13, 0, 0), New DateTime(2008, 2, 2, 15, 0, 0))
        leadingOutOfIntersection = range2.leadingRangeOutOfIntersectionTo(range1)
        Assert.IsTrue(leadingOutOfIntersection Is Nothing, "expected no leading time range")
    End Sub

    ''' <summary>
    ''' Mirror of the leading case: the part of range2 after range1 ends. The result is Nothing when
    ''' no such part exists or when the ranges only touch.
    ''' </summary>
    <Test()> _
    Public Sub trailingRangeOfIntersectionToTest()
        Dim range1 As TimeRange
        Dim range2 As TimeRange
        Dim trailingOutOfIntersection As TimeRange

        range1 = New TimeRange(New DateTime(2008, 2, 2, 12, 0, 0), New DateTime(2008, 2, 2, 14, 0, 0))

        range2 = New TimeRange(New DateTime(2008, 2, 2, 12, 0, 0), New DateTime(2008, 2, 2, 14, 0, 0))
        trailingOutOfIntersection = range2.trailingRangeOutOfIntersectionTo(range1)
        Assert.IsTrue(trailingOutOfIntersection Is Nothing, "expected no trailing time range")

        ' Here the start, 13:00, is later than the end, 12:00, and the test expects Nothing for
        ' this inverted range.
        range2 = New TimeRange(New DateTime(2008, 2, 2, 13, 0, 0), New DateTime(2008, 2, 2, 12, 0, 0))
        trailingOutOfIntersection = range2.trailingRangeOutOfIntersectionTo(range1)
        Assert.IsTrue(trailingOutOfIntersection Is Nothing, "expected no trailing time range")

        ' Ending together with range1 at 14:00 leaves no trailing part.
        range2 = New TimeRange(New DateTime(2008, 2, 2, 13, 0, 0), New DateTime(2008, 2, 2, 14, 0, 0))
        trailingOutOfIntersection = range2.trailingRangeOutOfIntersectionTo(range1)
        Assert.IsTrue(trailingOutOfIntersection Is Nothing, "expected no trailing time range")

        range2 = New TimeRange(New DateTime(2008, 2, 2, 13, 0, 0), New DateTime(2008, 2, 2, 15, 0, 0))
        ' 13:00–15:00 runs an hour past 14:00, so the trailing span must be positive.
        trailingOutOfIntersection = range2.trailingRangeOutOfIntersectionTo(range1)
        Assert.IsTrue(trailingOutOfIntersection.Span.TotalSeconds > 0.0, "expected trailing time range")

        ' Touching at 14:00 gives Nothing, even though all of range2 lies after range1.
        range2 = New TimeRange(New DateTime(2008, 2, 2, 14, 0, 0), New DateTime(2008, 2, 2, 15, 0, 0))
        trailingOutOfIntersection = range2.trailingRangeOutOfIntersectionTo(range1)
        Assert.IsTrue(trailingOutOfIntersection Is Nothing, "expected no trailing time range")
    End Sub

End Class
