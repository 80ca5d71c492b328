/*
 * Supplies named integer constants through holder classes for vertex positions, colour indices and
 * phase numbers, plus an internal holder with a session constant and two serializable enumerations
 * for return codes and reference-count mode.
 */
using System;

namespace Dravarel.MGDS {
  public class VertexAt {

    /// <summary>
    /// The private constructor means these classes are used only through their constants and are
    /// never instantiated.
    /// </summary>
    private VertexAt() {}

    /// <summary>
    /// Both positions are negative, so they cannot equal any ordinary zero-based vertex index.
    /// </summary>
    public const int Start = -1;
    public const int End   = -2;
  }

  public class Col {

    private Col() {}
    
    public const int Background = 0;
    public const int Col1  = 1;
    public const int Col2  = 2;
    public const int Col3  = 3;
    public const int Col4  = 4;
    public const int Col5  = 5;
    public const int Col6  = 6;
    public const int Col7  = 7;
    public const int Col8  = 8;
    public const int Col9  = 9;
    public const int Col10 = 10;
    public const int Col11 = 11;
    public const int Col12 = 12;
    public const int Col13 = 13;
    public const int Col14 = 14;
    public const int Col15 = 15;
    public const int Col16 = 16;
    public const int Col17 = 17;
    public const int Col18 = 18;
    public const int Col19 = 19;
    public const int Col20 = 20;
    public const int Col21 = 21;
    public const int Col22 = 22;
    public const int Col23 = 23;
    public const int Col24 = 24;
    public const int Col25 = 25;
    public const int Col26 = 26;
    public const int Col27 = 27;
    public const int Col28 = 28;
    public const int Col29 = 29;
    public const int Col30 = 30;
    /// <summary>
    /// Max is 256 while the named indices stop at Col30, so indices between Col30 and Max have no
    /// named constant here.
    /// </summary>
    public const int Max   = 256;

    /// <summary>Colour -1 usually implies highlight.</summary>
    /// <remarks>
    /// <para>Colour -1 usually implies highlight.</para>
    /// </remarks>
    public const int Select = -1;
  }
  
  /// <summary>The phase number.</summary>
  /// <remarks>
  /// <para>Generally, phase numbers &gt;= 0 are used to draw regular phases.  
  /// GDS hardware may understand phase numbers &lt; 0 differently.</para>
  /// </remarks>
  public class PhaseNum {

    private PhaseNum() {}

    /// <summary>
    /// FastDraw is negative, so it falls in the range the class remarks say hardware may treat
    /// differently from regular phases.
    /// </summary>
    public const int FastDraw = -2;
  }

  internal class Conv {

    public const int AnySession = 0;

    private Conv() {}

    [Serializable]
    public enum Ret {
      Fail     = 0,
      OK       = 1,
      RefCount = 2,
      Timeout  = 3,
      Active   = 4
    }

    [Serializable]
    public enum Ref {
      NoRefCount = 0,
      RefCount   = 1
    }
  }
}
