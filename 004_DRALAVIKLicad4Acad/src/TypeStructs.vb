' Record structures filled by the catalogue readers LiDB_GetType... (GlobalDbVar*.vb,
' CustomPart3DdataDB.vb) and read by the part builders LiTypeNN.vb.
Public Module TypeStructs

    ''' <summary>
    ''' As in every record of this module, TYPE3L starts with the four String fields TypNr,
    ''' CAT_METRIC, CAT_IMPERIAL and IS_NUCLEAR, and its own Double dimensions follow. Being a
    ''' Structure, it is a value type, so each assignment or ByVal argument copies every field, and
    ''' a change made to the copy never reaches the original.
    ''' </summary>
    Public Structure TYPE3L
        ''' <summary>
        ''' IS_NUCLEAR is declared as a String and not a Boolean, so any test on it compares text.
        ''' Like every String field here, it holds Nothing until something assigns it.
        ''' </summary>
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        ''' <summary>
        ''' A Double field that is never assigned reads as 0. A builder cannot tell a dimension that
        ''' was left unset from a real zero by its value alone.
        ''' </summary>
        Public DA, B1, F, N As Double
    End Structure

    ''' <summary>
    ''' Visual Basic ignores case in identifiers, so each one-letter field names exactly one member
    ''' whatever its case. Adding a "D" to TYPE11 would clash with the existing d.
    ''' </summary>
    Public Structure TYPE11
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        ''' <summary>
        ''' DL and DL1 are separate identifiers, as are t1 and the other letters. Renaming any of
        ''' them breaks every reader and builder that names the field.
        ''' </summary>
        Public a, l, DL, DL1, c, x, h, P, O, F, t1, e, d, g, m, z As Double
    End Structure

    Public Structure TYPE12_9
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public l, B, w, r, s, D2, y, n, x As Double
    End Structure

    Public Structure TYPE16_15
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public e, a1, F, b1, t, k, l, s As Double
        ''' <summary>
        ''' count is the only Integer in TYPE16_15. Converting a Double into it with CInt, or
        ''' implicitly, rounds half to even instead of truncating: 2.5 becomes 2 and 3.5 becomes 4.
        ''' </summary>
        Public count As Integer
        ''' <summary>
        ''' This record already declares A, so no lowercase a can be added to it. aa1 and bb1 remain
        ''' distinct from a1 and b1.
        ''' </summary>
        Public A, N, Z, C, H, O, P, t1, aa1, bb1 As Double
    End Structure

    ''' <summary>
    ''' TYPE16_25 declares 40 Double fields over two lines, 23 on the first and 17 on the second,
    ''' which is more than any other record in this module.
    ''' </summary>
    Public Structure TYPE16_25
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        ''' <summary>
        ''' d, D1, D2, d3 and D4 are five different names because their suffixes differ. A bare D
        ''' would collide with d.
        ''' </summary>
        Public a, B, b1, c, d, D1, D2, d3, D4, e, F, g, h, i, j, k, k1, l, m, n, O, P, p1 As Double
        Public Q, r, R1, R2, R3, R4, RD, s, SG, t, U, v, w, x, X1, y, z As Double
    End Structure

    Public Structure TYPE18
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        ''' <summary>
        ''' TYPE18 keeps X1 and x as separate fields, and sm_SW, smp_B2 and la_B are single
        ''' identifiers despite their underscores.
        ''' </summary>
        Public E, X1, B_G, W1, L, A, k1, k2, O, h, x, sm_SW, d2, smp_B2, la_B, d3, R, s As Double
        ''' <summary>
        ''' GRADE is a Double here and in TYPE19, so it takes part in arithmetic and defaults to 0,
        ''' not to Nothing.
        ''' </summary>
        Public GRADE As Double
    End Structure

    Public Structure TYPE19
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        ''' <summary>
        ''' In TYPE19, Pt and Pt1 are Doubles, while the field Pt in TYPE79_15 is a String. Code
        ''' that handles both records cannot treat that name the same way.
        ''' </summary>
        Public E, l, A, k1, k2, O, h, x, B_G, U, U1, U2, t3, X_KS, Z3, D1, D2, D3, Pt, Pt1 As Double
        Public GRADE As Double
    End Structure

    Public Structure TYPE19_G
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        ''' <summary>
        ''' Referenz gives TYPE19_G a fifth String field beyond the shared four, and it also starts
        ''' as Nothing.
        ''' </summary>
        Public Referenz As String
        ''' <summary>
        ''' dAS, EF, GewG and SW are multi-letter names. Because case is ignored, a new field
        ''' spelled DAS or gewg would clash with them.
        ''' </summary>
        Public A, B, t, U, C, R, s, d1, d3, J, dAS, EF, GewG, V, SG, SW As Double
    End Structure

    Public Structure TYPE21
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public x, a, e, B, h As Double
    End Structure

    Public Structure TYPE22
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public h, c, r, SG, D2, a, e, x As Double
    End Structure

    Public Structure TYPE25
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public x, a, h As Double
    End Structure

    Public Structure TYPE26
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public a, B, D2, h, x As Double
    End Structure

    Public Structure TYPE27_2
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public e, h, c, F, f1, r, D1, D2, d3, s As Double
    End Structure

    Public Structure TYPE27_9
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public c, F, r, D1, D2, s As Double
    End Structure

    Public Structure TYPE28
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public a, B, d, e, h, s As Double
    End Structure

    Public Structure TYPE29
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public A, B, D, d1, d2, s, t, E, F, LA As Double
    End Structure

    Public Structure TYPE29_9
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public B, s, e, a As Double
    End Structure

    Public Structure TYPE30
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public d, c, B, r, F, a, SG As Double
    End Structure

    Public Structure TYPE32
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public e, H1, D1, d3, r, k, R1, k1, SG As Double
    End Structure

    Public Structure TYPE33
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public d, r, F, c, SG As Double
    End Structure

    Public Structure TYPE34
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        ''' <summary>
        ''' Several TYPE34 fields carry a t34_ prefix, such as t34_L_min, t34_L_2, t34_L_3 and
        ''' t34_t2, while L_max has none. Code must use each spelling exactly as declared.
        ''' </summary>
        Public t34_L_min, t34_L_2, t34_L_3, L_max, DA, F, B, D, E, dN, d2, d4, t1, t34_t2 As Double
        Public s, H, t34_O, t34_M, N As Double
        ''' <summary>
        ''' t34_load_group and Bracket are Strings placed between Double groups, so they default to
        ''' Nothing while the fields around them default to 0.
        ''' </summary>
        Public t34_load_group, Bracket As String
        ''' <summary>
        ''' The four weight-style fields t34_kg_min, t34_kg2, t34_kg3 and t34_kg_max follow the same
        ''' prefix pattern as the L fields above.
        ''' </summary>
        Public t34_kg_min, t34_kg2, t34_kg3, t34_kg_max, C, A As Double
    End Structure

    Public Structure TYPE35
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public l, B, i, PL, Q, F, e As Double
    End Structure

    Public Structure TYPE36
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public DA, a, d, D1, e, s, B5, B7, H8, L12, g, h, HS, HR, b3 As Double
    End Structure

    Public Structure TYPE37
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public DA, a, c, m, e, B, EB, h, k, P, b1, v, w, B4 As Double
    End Structure

    Public Structure TYPE39
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public a, B, d, m As Double
    End Structure

    Public Structure TYPE40
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public B, D2, DA As Double
    End Structure

    Public Structure TYPE41_1
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public a, h, c, g, r, t As Double
    End Structure

    Public Structure TYPE41_3
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public e, r, RA, R1, t, c, g, a1, a2 As Double
    End Structure

    Public Structure TYPE42
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public B, s, c, D2, e, F As Double
    End Structure

    Public Structure TYPE42_00
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public B, t, OD As Double
    End Structure

    Public Structure TYPE42_17
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public e, B, g, F, s, a As Double
    End Structure

    Public Structure TYPE43
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public a, B, s, c, C1, D1, D2, e, F As Double
    End Structure

    Public Structure TYPE44
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public DA, e, a, BE, h, d, c, B, F, s, t, D1, GT As Double
    End Structure

    Public Structure TYPE44_5
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        ''' <summary>
        ''' TYPE44_5 holds 30 Doubles. Names such as A4, B4, C4, D4 and DB4 differ only by letters
        ''' and digits, and none of them collides with another under case-insensitive matching.
        ''' </summary>
        Public e, a1, b1, C1, f1, G1, k1, Q1, U1, s, n2, s1, s2, A4, B4, C4, D4, e4, f4, t As Double
        Public A5, C5, D5, E5, f5, s3, DB4, D1, B2, b3 As Double
    End Structure

    Public Structure TYPE45
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public l, c, a, D2, D1, y, x, F, s, e, B As Double
    End Structure

    Public Structure TYPE46
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public L, A, C, B, S1, S, N, F, D, R, PL, SP As Double
    End Structure

    ''' <summary>
    ''' TYPE48 shares most field names with TYPE46 but adds D4 and lacks PL and SP. As separate
    ''' types, one cannot be assigned to the other.
    ''' </summary>
    Public Structure TYPE48
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public L, A, C, B, S1, D4, S, N, F, D, R As Double
    End Structure

    Public Structure TYPE49_0
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public A, B, C, T, A1 As Double
    End Structure

    Public Structure TYPE49_1
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public A, B, S, C, D2, E, F, L, N, O, H As Double
    End Structure

    Public Structure TYPE49_2
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public E1, A, BB, T, VFF, B, S, C, D2, E, F, SS As Double
    End Structure

    Public Structure TYPE51
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public E, A1, C, B, S, A2, D, D1 As Double
    End Structure

    Public Structure TYPE52
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public E, A1, C, B, S, L, D, D1, D2 As Double
    End Structure

    Public Structure TYPE53_19
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public C, F, S, L, H, E1, A1, f1, H1, L2, D2, d21, n1 As Double
    End Structure

    Public Structure TYPE53_29
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        ''' <summary>
        ''' f_s and F are distinct identifiers, and so are D, D1 and D2. Any new field named f or d
        ''' would collide with F or D.
        ''' </summary>
        Public C, F, D, D2, D1, f_s, S, H, A, Z, B, G, N, Ages As Double
    End Structure

    Public Structure TYPE54_19
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public s, l, Rmin, Rmax As Double
    End Structure

    Public Structure TYPE54_29
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        ''' <summary>
        ''' TYPE54_29 names its first dimension Sx where TYPE54_19 uses s, so code that handles both
        ''' records has to name them separately.
        ''' </summary>
        Public Sx, l, Rmin, Rmax As Double
    End Structure

    Public Structure TYPE54_39
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public s, l As Double
    End Structure

    ''' <summary>
    ''' TYPE55 holds only the four shared String fields and has no dimension at all.
    ''' </summary>
    Public Structure TYPE55
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
    End Structure

    Public Structure TYPE56
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public d, c, B, s As Double
    End Structure

    ''' <summary>
    ''' TYPE56_91 likewise carries only the four shared String fields.
    ''' </summary>
    Public Structure TYPE56_91
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
    End Structure

    ''' <summary>
    ''' TYPE57_11 and TYPE57_12 declare identical fields but are distinct types. Moving data between
    ''' them means copying it field by field.
    ''' </summary>
    Public Structure TYPE57_11
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public OD, e, B, t, a As Double
    End Structure

    Public Structure TYPE57_12
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public OD, e, B, t, a As Double
    End Structure

    ''' <summary>
    ''' TYPE58_12 and TYPE58_3456 also match field for field and still cannot be assigned to each
    ''' other directly.
    ''' </summary>
    Public Structure TYPE58_12
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public Emin, Emax, Dxs, a, t As Double
    End Structure

    Public Structure TYPE58_3456
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public Emin, Emax, Dxs, a, t As Double
    End Structure

    Public Structure TYPE60
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public g, e, x, c, d, F As Double
    End Structure

    Public Structure TYPE61
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public D1, k, F, L1, a, x, e, c, g As Double
    End Structure

    Public Structure TYPE62
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public a, B, x As Double
    End Structure

    Public Structure TYPE63
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public M, G, S, H, Gew As Double
    End Structure

    Public Structure TYPE64
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public a, B As Double
    End Structure

    Public Structure TYPE65
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public l, D2 As Double
    End Structure

    Public Structure TYPE70
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        ''' <summary>
        ''' Variante and Gln are Integers among Doubles, so a Double placed in either one is rounded
        ''' half to even.
        ''' </summary>
        Public Variante As Integer
        Public D, DA, A, B, C, H As Double
        Public Gln As Integer
        Public Gla, Glb As Double
    End Structure

    Public Structure TYPE70_LT
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public T, L1 As Double
    End Structure

    Public Structure TYPE71
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public e, a, a1, b1, F, t, U, L1, n, ANZ As Double
    End Structure

    Public Structure TYPE72
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public a, B As Double
    End Structure

    Public Structure TYPE73
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public a, e, k, D1, g, h, F, c As Double
    End Structure

    Public Structure TYPE74
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public a, e As Double
    End Structure

    Public Structure TYPE75
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public a, e, c, s As Double
    End Structure

    Public Structure TYPE77
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        ''' <summary>
        ''' LG_INTERN is the only Integer in TYPE77, and it defaults to 0 like the Doubles beside
        ''' it.
        ''' </summary>
        Public LG_INTERN As Integer
        Public E, B, H, R, R2, T As Double
    End Structure

    Public Structure TYPE78
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public B, e, v, m, c, Ri, d, h, s, O, U, j, g, F, w, x, B_x As Double
    End Structure

    Public Structure TYPE79_11
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public Lmax, x, a, h, H1, U, e As Double
    End Structure

    Public Structure TYPE79_15
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public Lmax, e, B As Double
        ''' <summary>
        ''' Pt is a String in TYPE79_15, so it defaults to Nothing and takes no part in arithmetic,
        ''' unlike PH, PB, PD and their T3 counterparts.
        ''' </summary>
        Public Pt As String
        Public PH, PB, PD, T3PH, T3PB, T3PD As Double
    End Structure

    Public Structure TYPE79_19
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public e, Lmax As Double
    End Structure

    Public Structure TYPE79_34_39
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public l, U, w, s, B, e, r, c, v, t, P, Q As Double
    End Structure

    Public Structure TYPE79_37
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public Lmax, e, a, B, s As Double
    End Structure

    Public Structure TYPE202
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public e, r, F, h, SG, k, a As Double
    End Structure

    ''' <summary>
    ''' TYPE209 uses four of TYPE202's field names, r, F, SG and k. It is still a separate type and
    ''' cannot receive a TYPE202 value.
    ''' </summary>
    Public Structure TYPE209
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public r, F, SG, k As Double
    End Structure

    Public Structure TYPE760
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public c, bmin, tmax, s, a1, a2, k1, k2, k3, k4, k5 As Double
    End Structure

    ''' <summary>
    ''' TYPE761 shares c, bmin, tmax, s and k1 to k5 with TYPE760 but has a instead of a1 and a2.
    ''' Its e and E_x are distinct fields.
    ''' </summary>
    Public Structure TYPE761
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public c, bmin, bmax, x, tmax, Lmin, Lmax, e, E_x, s, a, k1, k2, k3, k4, k5 As Double
    End Structure

    Public Structure TYPE4200
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public B, T As Double
    End Structure

    ''' <summary>
    ''' TYPE__IP keeps its double underscore as written. Its lowercase b is distinct from B42, but
    ''' any plain B added to it would clash with b.
    ''' </summary>
    Public Structure TYPE__IP
        Public TypNr, CAT_METRIC, CAT_IMPERIAL, IS_NUCLEAR As String
        Public DA, b, B42, T As Double
    End Structure
End Module
