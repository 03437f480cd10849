' Builds a fixed, hard-coded catalogue of worksheet sets and hands it out through Items. The
' constructor creates a collection and fills it with SetReference entries. Each entry carries a
' ClassName string, a display ListName, a ListCategory label and up to four flags: BasicSet,
' StarterSet, BasicFactsSet and HasAnswerBank. Every entry follows the same three steps: New, a
' With block of assignments, then Items.Add. Nothing is read from outside, so the list is the same
' for every instance. The instance owns the collection and disposes it in Dispose, so reading
' Items should be finished before Dispose is called.
Imports ZallaLor.MathResourceStudio7.MyCollections

''' <summary>
''' The only resource this class releases is the collection it creates itself, which is why it
''' implements IDisposable.
''' </summary>
Friend Class SetReferences : Implements IDisposable

    ''' <summary>
    ''' ReadOnly removes the setter, so outside code cannot replace the collection. The collection
    ''' object itself is still reachable, and its Add can be called, as the constructor does. The
    ''' backing field _items is assigned directly in New, which is one of the places a ReadOnly
    ''' auto-property may be set.
    ''' </summary>
    Friend ReadOnly Property Items As TCollection(Of SetReference)

    ''' <summary>
    ''' All entries are added here. They are grouped into contiguous blocks by ListCategory, and the
    ''' category blocks run in alphabetical order from Advanced Number Operations to Time. A new set
    ''' therefore fits inside the block for its category to keep that layout.
    ''' </summary>
    Friend Sub New()

        ' _items must exist before the first Items.Add, because Items returns this same field.
        ' Moving this line below any Add would make that call run against Nothing.
        _items = New TCollection(Of SetReference)

        ' s is a scratch variable reused for every entry. It only holds the object being filled
        ' until it is passed to the collection.
        Dim s As SetReference

        ' Each block starts with New SetReference so the assignments land on a fresh instance.
        ' Without it, the next block would start from the previous entry's values, and any flag it
        ' did not assign would carry over.
        s = New SetReference
        ' With s evaluates s once and applies each dot-prefixed assignment to it. Properties not
        ' named inside a block keep whatever default SetReference gives them.
        With s
            ' ClassName is a plain string literal, so the compiler does not check it against any
            ' type. A misspelling shows up only where the string is later used.
            .ClassName = "AdvancedAddition"
            ' ListName is the visible label and need not echo ClassName. For example,
            ' AdvancedMultiplicationPowers is listed as Powers of Ten further down.
            .ListName = "Advanced Addition"
            ' ListCategory is written out as a literal in every entry. Two entries share a
            ' category only if these strings match exactly, so a variant spelling would form a
            ' separate group.
            .ListCategory = "Advanced Number Operations"
            ' BasicSet, StarterSet and BasicFactsSet are only ever assigned True in this table. An
            ' entry with no line for one of them leaves it at SetReference's default.
            .BasicSet = True
        End With
        ' The entry is added only after the With block closes, so the collection receives it with
        ' every property already assigned.
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "AdvancedDivision"
            .ListName = "Advanced Division"
            .ListCategory = "Advanced Number Operations"
            .BasicSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            ' This entry and the next assign no flags at all. Both rely entirely on SetReference's
            ' defaults for BasicSet, StarterSet, BasicFactsSet and HasAnswerBank.
            .ClassName = "AdvancedDivisionRemainders"
            .ListName = "Advanced Division: Remainders"
            .ListCategory = "Advanced Number Operations"
        End With
        Items.Add(s)


        s = New SetReference
        With s
            .ClassName = "AdvancedDivisionNoRemainders"
            .ListName = "Advanced Division: No Remainders"
            .ListCategory = "Advanced Number Operations"
        End With
        Items.Add(s)


        s = New SetReference
        With s
            .ClassName = "AdvancedMultiplication"
            .ListName = "Advanced Multiplication"
            .ListCategory = "Advanced Number Operations"
            .BasicSet = True
        End With
        Items.Add(s)


        s = New SetReference
        With s
            .ClassName = "AdvancedMultiplicationMultipliers"
            .ListName = "Advanced Multiplication: Selected Multipliers"
            .ListCategory = "Advanced Number Operations"
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "AdvancedDivisionDivisors"
            .ListName = "Advanced Division: Selected Divisors"
            .ListCategory = "Advanced Number Operations"
        End With
        Items.Add(s)


        s = New SetReference
        With s
            .ClassName = "AdvancedMultiplicationPowers"
            ' ListName here does not mention multiplication at all. Any lookup that goes by
            ' ClassName and any that goes by ListName will therefore see different wording for
            ' this one set.
            .ListName = "Powers of Ten"
            .ListCategory = "Advanced Number Operations"
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "AdvancedSubtraction"
            .ListName = "Advanced Subtraction"
            .ListCategory = "Advanced Number Operations"
            .BasicSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "MixedAdvancedOps"
            .ListName = "Mixed Advanced Operations"
            .ListCategory = "Advanced Number Operations"
        End With
        Items.Add(s)


        s = New SetReference
        With s
            .ClassName = "MultipleAddends"
            .ListName = "Multiple Addends"
            .ListCategory = "Advanced Number Operations"
            .BasicSet = True
            ' Across the whole table, every entry that sets StarterSet also sets BasicSet, and
            ' every entry that sets BasicFactsSet also sets both. The three flags therefore nest,
            ' and a new entry that broke this nesting would be the first to do so.
            .StarterSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            ' ClassName values come in two forms, plain (MultipleAddends above) and dotted (this
            ' one), even within one category. This class never splits or parses the string, so
            ' either form is stored as written.
            .ClassName = "AdvancedOps.MultipleOperations"
            .ListName = "Multiple Operations"
            .ListCategory = "Advanced Number Operations"
            .BasicSet = True
            .StarterSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "AdvancedOps.FindOperators"
            .ListName = "Multiple Operations: Missing Operators"
            .ListCategory = "Advanced Number Operations"
            .BasicSet = True
            .StarterSet = True
            ' HasAnswerBank is the only flag that is only ever assigned False here. It is written
            ' in the entries that opt out; entries without this line keep SetReference's default.
            .HasAnswerBank = False
        End With
        Items.Add(s)

        s = New SetReference
        With s
            ' The category changes to Algebra here. Its seven entries form one contiguous run.
            .ClassName = "Algebra.EquationsI"
            .ListName = "Equations: Single Variable (One Side)"
            .ListCategory = "Algebra"
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "Algebra.EquationsDefinedVariable"
            .ListName = "Equations: Defined Variable"
            .ListCategory = "Algebra"
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "Algebra.PreAlgebraEquations1Side"
            .ListName = "Pre-Algebra Equations: One Side"
            .ListCategory = "Algebra"
            .BasicSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "Algebra.PreAlgebraEquations2Sides"
            .ListName = "Pre-Algebra Equations: Two Sides"
            .ListCategory = "Algebra"
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "Algebra.NumberProblems"
            .ListName = "Number Problems"
            .ListCategory = "Algebra"
            .BasicSet = True
            .StarterSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "Algebra.Inequalities"
            .ListName = "Inequalities"
            .ListCategory = "Algebra"
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "Algebra.SimplifyExpressions"
            .ListName = "Simplifying Expressions"
            .ListCategory = "Algebra"
        End With
        Items.Add(s)

        s = New SetReference
        With s
            ' This ListName begins with Multiple Operations, like an Advanced entry above, yet the
            ' entry is filed under Basic Number Operations. Grouping follows ListCategory, not the
            ' wording of ListName.
            .ClassName = "AdditionSubtraction"
            .ListName = "Multiple Operations: Addition Subtraction"
            .ListCategory = "Basic Number Operations"
            .BasicSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "BasicAddition"
            .ListName = "Basic Addition"
            .ListCategory = "Basic Number Operations"
            .BasicSet = True
            .StarterSet = True
            ' BasicFactsSet appears here for the first time. Like every other entry that sets it,
            ' this one also sets StarterSet and BasicSet.
            .BasicFactsSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "BasicAdditionConstantAddend"
            .ListName = "Basic Addition: Fixed Addend"
            .ListCategory = "Basic Number Operations"
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "BasicAdditionRegrouping"
            .ListName = "Basic Addition: Regrouping"
            .ListCategory = "Basic Number Operations"
            .BasicSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "BasicAdditionDoubles"
            .ListName = "Basic Addition: Doubles"
            .ListCategory = "Basic Number Operations"
            .BasicSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "BasicMultiplication"
            .ListName = "Basic Multiplication"
            .ListCategory = "Basic Number Operations"
            .BasicSet = True
            .StarterSet = True
            .BasicFactsSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "BasicMultiplicationConstantFactor"
            .ListName = "Basic Multiplication: Fixed Factor"
            .ListCategory = "Basic Number Operations"
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "BasicDivision"
            .ListName = "Basic Division"
            .ListCategory = "Basic Number Operations"
            .BasicSet = True
            .StarterSet = True
            .BasicFactsSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "BasicSubtraction"
            .ListName = "Basic Subtraction"
            .ListCategory = "Basic Number Operations"
            .BasicSet = True
            .StarterSet = True
            .BasicFactsSet = True
        End With
        Items.Add(s)


        s = New SetReference
        With s
            .ClassName = "BasicSubtractionRegrouping"
            .ListName = "Basic Subtraction: Regrouping"
            .ListCategory = "Basic Number Operations"
            .BasicSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "MakeSum"
            .ListName = "Make Sum"
            .ListCategory = "Basic Number Operations"
            .BasicSet = True
        End With
        Items.Add(s)


        s = New SetReference
        With s
            .ClassName = "MixedBasicOps"
            .ListName = "Mixed Basic Operations"
            .ListCategory = "Basic Number Operations"
            .BasicSet = True
        End With
        Items.Add(s)


        s = New SetReference
        With s
            ' Plain and dotted ClassName forms are mixed inside this category as well, for example
            ' BasicAddition next to BasicNumberOperations.MatchUp.
            .ClassName = "BasicNumberOperations.MatchUp"
            .ListName = "Match-Ups"
            .ListCategory = "Basic Number Operations"
            ' Assignment order inside a With block does not matter, because each line sets a
            ' different property. Here HasAnswerBank comes before BasicSet, while other entries
            ' write it last.
            .HasAnswerBank = False
            .BasicSet = True
            .StarterSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "PictorialAddition"
            .ListName = "Pictorial Addition"
            .ListCategory = "Basic Number Operations"
            .BasicSet = True
            .StarterSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            ' This entry opts out of the answer bank but joins the basic set without being a
            ' starter set. That shows the two kinds of flag are set independently.
            .ClassName = "InputOutput"
            .ListName = "Input Output"
            .ListCategory = "Basic Number Operations"
            .HasAnswerBank = False
            .BasicSet = True

        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "QuickFacts"
            .ListName = "Quick Facts"
            .ListCategory = "Basic Number Operations"
            .BasicSet = True
            .StarterSet = True
            .BasicFactsSet = True
        End With
        Items.Add(s)


        s = New SetReference
        With s
            .ClassName = "BasicNumberOperations.FactFamilies"
            .ListName = "Fact Families"
            .ListCategory = "Basic Number Operations"
            .HasAnswerBank = False
            .BasicSet = True
            .StarterSet = True
            .BasicFactsSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            ' These four Word Problems entries share the WordProblems prefix with
            ' WordProblems.ProblemsPercent further down, which is filed under Ratio and Percent.
            ' The prefix in ClassName does not decide the category.
            .ClassName = "WordProblems.ProblemsAddition"
            .ListName = "Word Problems: Addition"
            .ListCategory = "Basic Number Operations"
            .BasicSet = True
            .StarterSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "WordProblems.ProblemsMultiplication"
            .ListName = "Word Problems: Multiplication"
            .ListCategory = "Basic Number Operations"
            .BasicSet = True

        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "WordProblems.ProblemsDivision"
            .ListName = "Word Problems: Division"
            .ListCategory = "Basic Number Operations"
            .BasicSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "WordProblems.ProblemsSubtraction"
            .ListName = "Word Problems: Subtraction"
            .ListCategory = "Basic Number Operations"
            .BasicSet = True
            .StarterSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            ' Consumer Math has seven entries. Only the first three join the basic set, and only
            ' Shopping Problems is also a starter set.
            .ClassName = "ConsumerMath.MoneyInWords"
            .ListName = "Money in Words"
            .ListCategory = "Consumer Math"
            .BasicSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "ConsumerMath.CountingMoney"
            .ListName = "Counting Money"
            .ListCategory = "Consumer Math"
            .BasicSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "ConsumerMath.ShoppingProblems"
            .ListName = "Shopping Problems"
            .ListCategory = "Consumer Math"
            .BasicSet = True
            .StarterSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "ConsumerMath.SimpleInterest"
            .ListName = "Simple Interest"
            .ListCategory = "Consumer Math"
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "ConsumerMath.CompoundInterest"
            .ListName = "Compound Interest"
            .ListCategory = "Consumer Math"
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "ConsumerMath.Wages"
            .ListName = "Wages"
            .ListCategory = "Consumer Math"
        End With
        Items.Add(s)

        s = New SetReference
        With s
            ' ShoppingProblems2 is a separate ClassName from ShoppingProblems, and its label adds
            ' II. Of the pair, only the first carries any flag.
            .ClassName = "ConsumerMath.ShoppingProblems2"
            .ListName = "Shopping Problems II"
            .ListCategory = "Consumer Math"

        End With
        Items.Add(s)

        s = New SetReference
        With s
            ' All four Coordinates entries opt out of the answer bank. Of them, only Plot Lines
            ' also joins the basic set.
            .ClassName = "Coordinates.RectangularCoordinates"
            .ListName = "Cartesian Coordinates: Four Quadrants"
            .ListCategory = "Coordinates"
            .HasAnswerBank = False
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "Coordinates.SingleRectangularCoordinates"
            .ListName = "Cartesian Coordinates: Single Quadrant"
            .ListCategory = "Coordinates"
            .HasAnswerBank = False
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "Coordinates.PlotLines"
            .ListName = "Plot Lines"
            .ListCategory = "Coordinates"
            .HasAnswerBank = False
            .BasicSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "Coordinates.SlopeIntercept"
            .ListName = "Graph Lines in Slope-Intercept Form"
            .ListCategory = "Coordinates"
            .HasAnswerBank = False

        End With
        Items.Add(s)

        s = New SetReference
        With s
            ' Custom Questions opts out of the answer bank, while Custom Word Problems in the next
            ' block assigns no flag at all.
            .ClassName = "CustomQuestions.Custom1"
            .ListName = "Custom Questions"
            .ListCategory = "Custom"
            .HasAnswerBank = False
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "CustomWordProblems.MyWordProblems"
            .ListName = "Custom Word Problems"
            .ListCategory = "Custom"

        End With
        Items.Add(s)

        s = New SetReference
        With s
            ' Twenty entries share the Fractions category. The four operation sets use plain names
            ' such as FractionsAddition, while the rest are dotted under Fractions or
            ' FractionWordProblems.
            .ClassName = "FractionsAddition"
            .ListName = "Fractions Addition"
            .ListCategory = "Fractions"
            .BasicSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "FractionsDivision"
            .ListName = "Fractions Division"
            .ListCategory = "Fractions"
            .BasicSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "FractionsMultiplication"
            .ListName = "Fractions Multiplication"
            .ListCategory = "Fractions"
            .BasicSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "FractionsSubtraction"
            .ListName = "Fractions Subtraction"
            .ListCategory = "Fractions"
            .BasicSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "Fractions.ComparingFractions"
            .ListName = "Comparing Fractions"
            .ListCategory = "Fractions"
            ' Both comparison sets opt out of the answer bank and assign no other flag. Neither is
            ' part of the basic set.
            .HasAnswerBank = False
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "Fractions.ComparingFractionalValues"
            .ListName = "Ordering Fractional Values"
            .ListCategory = "Fractions"
            .HasAnswerBank = False
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "Fractions.SimplifyingFractions"
            .ListName = "Simplifying Fractions"
            .ListCategory = "Fractions"
        End With
        Items.Add(s)


        s = New SetReference
        With s
            .ClassName = "Fractions.MultipleOperations"
            .ListName = "Fractions: Multiple Operations"
            .ListCategory = "Fractions"
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "Fractions.MixedToImproper"
            .ListName = "Mixed Numbers and Improper Fractions"
            .ListCategory = "Fractions"
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "Fractions.FractionsDecimals"
            .ListName = "Fractions and Decimals"
            .ListCategory = "Fractions"
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "Fractions.FractionRectangles"
            .ListName = "Fraction Identification - Rectangles"
            .ListCategory = "Fractions"
            .BasicSet = True
            .StarterSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "Fractions.FractionGrids"
            .ListName = "Fraction Identification - Grids"
            .ListCategory = "Fractions"
            .BasicSet = True
            .StarterSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "Fractions.MultiplicationXWholeNumbers"
            .ListName = "Multiplication with Whole Numbers"
            .ListCategory = "Fractions"
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "Fractions.DivisionWholeNumbers"
            .ListName = "Division with Whole Numbers"
            .ListCategory = "Fractions"
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "Fractions.EquivalentFractions"
            .ListName = "Equivalent Fractions"
            .ListCategory = "Fractions"
            .BasicSet = True
            .StarterSet = True
            ' Equivalent Fractions is the only Fractions entry that sets BasicFactsSet, so it is
            ' the one Fractions set carrying all three True flags.
            .BasicFactsSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "Fractions.MixedOperations"
            .ListName = "Mixed Operations with Fractions"
            .ListCategory = "Fractions"
        End With
        Items.Add(s)

        s = New SetReference
        With s
            ' This ClassName ends in ProblemsAddition, the same final segment as
            ' WordProblems.ProblemsAddition above. The full string, not the part after the dot, is
            ' what tells the two entries apart.
            .ClassName = "FractionWordProblems.ProblemsAddition"
            .ListName = "Word Problems: Fractions Addition"
            .ListCategory = "Fractions"
            .BasicSet = True
            .StarterSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "FractionWordProblems.ProblemsSubtraction"
            .ListName = "Word Problems: Fractions Subtraction"
            .ListCategory = "Fractions"
            .BasicSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "FractionWordProblems.ProblemsMultiplication"
            .ListName = "Word Problems: Fractions Multiplication"
            .ListCategory = "Fractions"
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "FractionWordProblems.ProblemsDivision"
            .ListName = "Word Problems: Fractions Division"
            .ListCategory = "Fractions"
        End With
        Items.Add(s)

        s = New SetReference
        With s
            ' Angles and Circles are the only plain names among the ten Geometry entries; the
            ' other eight are dotted under Geometry.
            .ClassName = "Angles"
            .ListName = "Angles"
            .ListCategory = "Geometry"
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "Circles"
            .ListName = "Circles"
            .ListCategory = "Geometry"
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "Geometry.Volume"
            .ListName = "Volume"
            .ListCategory = "Geometry"
            .BasicSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "Geometry.AreaShapes"
            .ListName = "Area Shapes"
            .ListCategory = "Geometry"
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "Geometry.Cubes"
            .ListName = "Volume Cubes"
            .ListCategory = "Geometry"
            .BasicSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "Geometry.Polygons"
            .ListName = "Polygons"
            .ListCategory = "Geometry"
            .BasicSet = True
            .StarterSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "Geometry.MeasuringLines"
            .ListName = "Measuring Lines"
            .ListCategory = "Geometry"
            .BasicSet = True
            .StarterSet = True
            .BasicFactsSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "Geometry.MeasuringRectangles"
            .ListName = "Measuring Rectangles"
            .ListCategory = "Geometry"
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "Geometry.PerimeterArea"
            .ListName = "Perimeter and Area"
            .ListCategory = "Geometry"
            .BasicSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            ' This ClassName has two dots rather than one. It is still stored and compared as a
            ' single string here.
            .ClassName = "Geometry.Pythagorean.PythagoreanTheorem"
            .ListName = "Pythagorean Theorem"
            .ListCategory = "Geometry"
        End With
        Items.Add(s)

        s = New SetReference
        With s
            ' GraphPaper.BarGraphs and MakeABarGraph.BarGraphs below share the final segment
            ' BarGraphs, and they also sit in different categories: Graph Paper here and Graphing
            ' there.
            .ClassName = "GraphPaper.BarGraphs"
            .ListName = "Bar Graphs"
            .ListCategory = "Graph Paper"
            .HasAnswerBank = False
            .BasicSet = True
            .StarterSet = True
            .BasicFactsSet = True
        End With
        Items.Add(s)


        s = New SetReference
        With s
            .ClassName = "GraphPaper.LineGraphs"
            .ListName = "Line Graphs"
            .ListCategory = "Graph Paper"
            .HasAnswerBank = False
            .BasicSet = True
            .StarterSet = True
            .BasicFactsSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "GraphPaper.XYGraphs"
            .ListName = "XY Graphs"
            .ListCategory = "Graph Paper"
            .HasAnswerBank = False
        End With
        Items.Add(s)

        s = New SetReference
        With s
            ' Both Graphing entries opt out of the answer bank and set nothing else, unlike the
            ' Graph Paper bar and line graph entries just above, which carry every True flag.
            .ClassName = "MakeABarGraph.BarGraphs"
            .ListName = "Make a Bar Graph"
            .ListCategory = "Graphing"
            .HasAnswerBank = False
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "MakeALineGraph.LineGraphs"
            .ListName = "Make a Line Graph"
            .ListCategory = "Graphing"
            .HasAnswerBank = False
        End With
        Items.Add(s)

        s = New SetReference
        With s
            ' Measurement holds five entries. The first two use plain names and assign no flags.
            .ClassName = "MetricMeasure"
            .ListName = "Metric Weights and Measures"
            .ListCategory = "Measurement"
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "USMeasure"
            .ListName = "US Weights and Measures"
            .ListCategory = "Measurement"
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "MetricConversion.MetricConversion"
            .ListName = "Metric Conversion"
            .ListCategory = "Measurement"
            .BasicSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            ' Reading Thermometers is the only Measurement entry that is a starter set, and also
            ' the only one without an answer bank.
            .ClassName = "Measurement.ReadingThermometers"
            .ListName = "Reading Thermometers"
            .ListCategory = "Measurement"
            .HasAnswerBank = False
            .BasicSet = True
            .StarterSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "Measurement.TemperatureConversion"
            .ListName = "Temperature Conversion"
            .ListCategory = "Measurement"
        End With
        Items.Add(s)

        s = New SetReference
        With s
            ' Number Concepts begins here with six entries. The two Roman numeral sets are its
            ' only starter sets.
            .ClassName = "RomanNumerals"
            .ListName = "Roman Numerals"
            .ListCategory = "Number Concepts"
            .BasicSet = True
            .StarterSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "RomanArabic"
            .ListName = "Roman Arabic Comparison"
            .ListCategory = "Number Concepts"
            .BasicSet = True
            .StarterSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "Exponents"
            .ListName = "Exponents"
            .ListCategory = "Number Concepts"
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "Roots"
            .ListName = "Roots"
            .ListCategory = "Number Concepts"
        End With
        Items.Add(s)


        s = New SetReference
        With s
            .ClassName = "ScientificNotation"
            .ListName = "Scientific Notation"
            .ListCategory = "Number Concepts"
        End With
        Items.Add(s)


        s = New SetReference
        With s
            .ClassName = "MeanMedianMode"
            .ListName = "Mean Median Mode Range"
            .ListCategory = "Number Concepts"
            .HasAnswerBank = False
            .BasicSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            ' All three Number Lines entries opt out of the answer bank. The integer set carries
            ' every True flag, the decimal set only BasicSet, and the fraction set none.
            .ClassName = "NumberLines.NumberLinesIntegers"
            .ListName = "Number Lines - Integers"
            .ListCategory = "Number Lines"
            .HasAnswerBank = False
            .BasicSet = True
            .StarterSet = True
            .BasicFactsSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "NumberLines.NumberLinesDecimals"
            .ListName = "Number Lines - Decimals"
            .ListCategory = "Number Lines"
            .HasAnswerBank = False
            .BasicSet = True
        End With
        Items.Add(s)


        s = New SetReference
        With s
            .ClassName = "NumberLines.NumberLinesFractions"
            .ListName = "Number Lines - Fractions"
            .ListCategory = "Number Lines"
            .HasAnswerBank = False
        End With
        Items.Add(s)

        s = New SetReference
        With s
            ' Numeration has eighteen entries, the third largest block after Basic Number
            ' Operations with twenty-one and Fractions with twenty.
            .ClassName = "AssociativeProperty"
            .ListName = "Associative Property"
            .ListCategory = "Numeration"
            .HasAnswerBank = False
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "DistributiveProperty"
            .ListName = "Distributive Property"
            .ListCategory = "Numeration"
            .HasAnswerBank = False
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "ComparingNumbers"
            .ListName = "Comparing Numbers"
            .ListCategory = "Numeration"
            .BasicSet = True
            .StarterSet = True
        End With
        Items.Add(s)


        s = New SetReference
        With s
            .ClassName = "CommutativeProperty"
            .ListName = "Commutative Property"
            .ListCategory = "Numeration"
            .HasAnswerBank = False
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "Numeration.CountingPatterns"
            .ListName = "Counting Patterns"
            .ListCategory = "Numeration"
            .HasAnswerBank = False
            .BasicSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            ' Count Up and Down combines an answer-bank opt-out with BasicSet and StarterSet. This
            ' shows HasAnswerBank is independent of the nested True flags.
            .ClassName = "Numeration.CountUpDown"
            .ListName = "Count Up and Down"
            .ListCategory = "Numeration"
            .HasAnswerBank = False
            .BasicSet = True
            .StarterSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "RoundingNumbers"
            .ListName = "Rounding Numbers"
            .ListCategory = "Numeration"
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "BeforeAfterBetween"
            .ListName = "Before After Between"
            .ListCategory = "Numeration"
            .BasicSet = True
            .StarterSet = True
            .BasicFactsSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "PrimeNumbers"
            .ListName = "Prime Numbers"
            .ListCategory = "Numeration"
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "Factors"
            .ListName = "Factors"
            .ListCategory = "Numeration"
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "Numeration.GreatestCommonFactor"
            .ListName = "Greatest Common Factor"
            .ListCategory = "Numeration"
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "Multiples"
            .ListName = "Multiples"
            .ListCategory = "Numeration"
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "Numeration.LowestCommonMultiple"
            .ListName = "Lowest Common Multiple"
            .ListCategory = "Numeration"
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "CountHowMany"
            .ListName = "Count How Many"
            .ListCategory = "Numeration"
            .BasicSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "PlaceValue"
            .ListName = "Place Value"
            .ListCategory = "Numeration"
            .BasicSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "ExpandedNotation"
            .ListName = "Expanded Notation"
            .ListCategory = "Numeration"
            .BasicSet = True
            .StarterSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "OrderingNumbers"
            .ListName = "Ordering Numbers"
            .ListCategory = "Numeration"
            .HasAnswerBank = False
            .BasicSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "CircleNumbers"
            .ListName = "Circle the Numbers"
            .ListCategory = "Numeration"
            .HasAnswerBank = False
            .BasicSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            ' Probability has a single entry, so it forms a category block of one.
            .ClassName = "Probability.Spinners"
            .ListName = "Probability Spinner"
            .ListCategory = "Probability"
            .BasicSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            ' Every one of the nine Puzzles entries opts out of the answer bank. They differ only
            ' in which True flags they add.
            .ClassName = "Puzzles.DiamondMath"
            .ListName = "Diamond Math"
            .ListCategory = "Puzzles"
            .HasAnswerBank = False
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "NumberPatterns"
            .ListName = "Number Patterns"
            .ListCategory = "Puzzles"
            .HasAnswerBank = False
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .ClassName = "MagicSquares"
            .ListName = "Magic Squares"
            .ListCategory = "Puzzles"
            .HasAnswerBank = False
        End With
        Items.Add(s)

        s = New SetReference
        With s
            ' Classname differs from ClassName only in letter case, and Visual Basic identifiers
            ' are case-insensitive, so this assigns the same property as the entries above.
            .Classname = "Puzzles.MagicStars"
            .ListName = "Magic Stars"
            .ListCategory = "Puzzles"
            .BasicSet = True
            .StarterSet = True
            .HasAnswerBank = False
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .Classname = "Puzzles.SecretTrails"
            .ListName = "Secret Trails"
            .ListCategory = "Puzzles"
            .HasAnswerBank = False
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .Classname = "Puzzles.AcrossDowns"
            .ListName = "Across-Downs"
            .ListCategory = "Puzzles"
            .BasicSet = True
            .HasAnswerBank = False
        End With
        Items.Add(s)


        s = New SetReference
        With s
            .Classname = "Puzzles.AdditionBox"
            .ListName = "Addition Box"
            .ListCategory = "Puzzles"
            .HasAnswerBank = False
            .BasicSet = True
            .StarterSet = True
            .BasicFactsSet = True
        End With
        Items.Add(s)


        s = New SetReference
        With s
            .Classname = "Puzzles.MultiplicationBox"
            .ListName = "Multiplication Box"
            .ListCategory = "Puzzles"
            .HasAnswerBank = False
            .BasicSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .Classname = "Puzzles.Sudoku"
            .ListName = "Sudoku"
            .ListCategory = "Puzzles"
            .HasAnswerBank = False
            ' StarterSet is written before BasicSet here. The result is the same as the usual
            ' order, since the two assignments touch different properties.
            .StarterSet = True
            .BasicSet = True
        End With
        Items.Add(s)


        s = New SetReference
        With s
            .Classname = "PercentBasic"
            .ListName = "Percent of Numbers - Basic"
            .ListCategory = "Ratio and Percent"
            .BasicSet = True
            .StarterSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .Classname = "PercentAdvanced"
            .ListName = "Percent of Numbers - Advanced"
            .ListCategory = "Ratio and Percent"
            .BasicSet = True
        End With
        Items.Add(s)


        s = New SetReference
        With s
            ' Ratio Conversions is the only Ratio and Percent entry that opts out of the answer
            ' bank.
            .Classname = "RatioPercent.RatioConversions"
            .ListName = "Ratio Conversions"
            .ListCategory = "Ratio and Percent"
            .HasAnswerBank = False
        End With
        Items.Add(s)

        s = New SetReference
        With s
            .Classname = "PercentDecimals"
            .ListName = "Percent and Decimals"
            .ListCategory = "Ratio and Percent"
        End With
        Items.Add(s)

        s = New SetReference
        With s
            ' WordProblems.ProblemsPercent shares its prefix with the Basic Number Operations word
            ' problems but is filed under Ratio and Percent.
            .ClassName = "WordProblems.ProblemsPercent"
            .ListName = "Word Problems: Percent"
            .ListCategory = "Ratio and Percent"
            .BasicSet = True
        End With
        Items.Add(s)


        s = New SetReference
        With s
            ' The four table drills and Counting Table set every True flag and opt out of the
            ' answer bank. The four circle drills that follow match them except that they do not
            ' set BasicFactsSet.
            .ClassName = "TableDrillAddition"
            .ListName = "Table Drill Addition"
            .ListCategory = "Tables and Drills"
            .HasAnswerBank = False
            .StarterSet = True
            .BasicSet = True
            .BasicFactsSet = True
        End With
        Items.Add(s)


        s = New SetReference
        With s
            .ClassName = "TableDrillDivision"
            .ListName = "Table Drill Division"
            .ListCategory = "Tables and Drills"
            .HasAnswerBank = False
            .StarterSet = True
            .BasicSet = True
            .BasicFactsSet = True
        End With
        Items.Add(s)


        s = New SetReference
        With s
            .ClassName = "TableDrillMultiplication"
            .ListName = "Table Drill Multiplication"
            .ListCategory = "Tables and Drills"
            .HasAnswerBank = False
            .StarterSet = True
            .BasicSet = True
            .BasicFactsSet = True
        End With
        Items.Add(s)


        s = New SetReference
        With s
            .ClassName = "TableDrillSubtraction"
            .ListName = "Table Drill Subtraction"
            .ListCategory = "Tables and Drills"
            .HasAnswerBank = False
            .StarterSet = True
            .BasicSet = True
            .BasicFactsSet = True
        End With
        Items.Add(s)


        s = New SetReference
        With s
            .ClassName = "CircleDrills.CircleDrillAddition"
            .ListName = "Circle Drill Addition"
            .ListCategory = "Tables and Drills"
            .HasAnswerBank = False
            .StarterSet = True
            .BasicSet = True
        End With
        Items.Add(s)


        s = New SetReference
        With s
            .ClassName = "CircleDrills.CircleDrillSubtraction"
            .ListName = "Circle Drill Subtraction"
            .ListCategory = "Tables and Drills"
            .HasAnswerBank = False
            .StarterSet = True
            .BasicSet = True
        End With
        Items.Add(s)


        s = New SetReference
        With s
            .ClassName = "CircleDrills.CircleDrillMultiplication"
            .ListName = "Circle Drill Multiplication"
            .ListCategory = "Tables and Drills"
            .HasAnswerBank = False
            .StarterSet = True
            .BasicSet = True
        End With
        Items.Add(s)


        s = New SetReference
        With s
            .ClassName = "CircleDrills.CircleDrillDivision"
            .ListName = "Circle Drill Division"
            .ListCategory = "Tables and Drills"
            .HasAnswerBank = False
            .StarterSet = True
            .BasicSet = True
        End With
        Items.Add(s)


        s = New SetReference
        With s
            .ClassName = "CountingTable"
            .ListName = "Counting Table"
            .ListCategory = "Tables and Drills"
            .HasAnswerBank = False
            .StarterSet = True
            .BasicSet = True
            .BasicFactsSet = True
        End With
        Items.Add(s)

        s = New SetReference
        With s
            ' Time has three entries. Telling Time is its only starter set, and Time Conversions
            ' assigns no flags.
            .ClassName = "TellingTime"
            .ListName = "Telling Time"
            .ListCategory = "Time"
            .HasAnswerBank = False
            .StarterSet = True
            .BasicSet = True
        End With
        Items.Add(s)


        s = New SetReference
        With s
            .ClassName = "TimePassages"
            .ListName = "Time Passages"
            .ListCategory = "Time"
            .HasAnswerBank = False
            .BasicSet = True
        End With
        Items.Add(s)


        s = New SetReference
        With s
            .ClassName = "TimeConversions"
            .ListName = "Time Conversions"
            .ListCategory = "Time"
        End With
        ' This is the last Add. Once it returns, Items holds the full table and this class adds
        ' nothing further.
        Items.Add(s)

    End Sub

#Region " IDisposable Support "
    ''' <summary>
    ''' The flag starts False and becomes True after the first call to Dispose(Boolean), whatever
    ''' argument that call received.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Because of this guard, only the first call does any work; later calls pass straight
        ' through to setting the flag again.
        If Not Me.disposedValue Then
            ' disposing is True only when reached from the public Dispose. A call with False skips
            ' the collection but still sets the flag, so a later Dispose() would no longer dispose
            ' _items.
            If disposing Then
                ' _items is disposed but not set to Nothing, so Items still returns the same
                ' collection object afterwards.
                _items.Dispose()
            End If
        End If
        ' The flag is set outside both If blocks, so it ends up True on every path, including
        ' repeat calls, where setting it again changes nothing.
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' SuppressFinalize tells the runtime not to run a finalizer for this instance once it has
        ' been disposed this way. Because Dispose(Boolean) is Overridable, a derived class can add
        ' its own cleanup and still reach the base method.
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
