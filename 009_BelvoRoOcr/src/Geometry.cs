/*
 * Turns a point set into a rotated rectangle and solves a perspective mapping between
 * quadrilaterals. Hull gives the convex hull, and MinAreaRect searches it for the smallest-area
 * enclosing rectangle. OrderBox puts four corners in a fixed order, and Expand grows or shrinks a
 * box about its centre. Expand treats corners 0-1 and 0-3 as adjacent sides, which is how OrderBox
 * arranges them. InversePerspective solves the 3x3 homography that takes destination corners to
 * source corners. No state is shared.
 */
using System;
using System.Collections.Generic;

namespace BelvoRo.Ocr
{
  internal static class Geometry
  {
    public static List<Pt> Hull( List<Pt> aPoints )
    {
      List<Pt> s = new List<Pt>( aPoints );
      // The monotone chain needs points sorted by X, then Y. It builds the lower hull left to
      // right, then the upper hull right to left.
      s.Sort( ( a, b ) => a.X != b.X ? a.X.CompareTo( b.X ) : a.Y.CompareTo( b.Y ) );
      int n = s.Count;
      // Fewer than three points come back sorted, with no hull test.
      if ( n < 3 ) return s;
      // A cross product of zero or less pops the last point, so collinear points are dropped.
      Pt[] h = new Pt[2 * n]; int k = 0;
      for ( int i = 0; i < n; i++ )
      {
        while ( k >= 2 && Cross( h[k - 2], h[k - 1], s[i] ) <= 0 ) k--;
        h[k++] = s[i];
      }
      // t keeps the upper pass from popping into the finished lower hull.
      int t = k + 1;
      for ( int i = n - 2; i >= 0; i-- )
      {
        while ( k >= t && Cross( h[k - 2], h[k - 1], s[i] ) <= 0 ) k--;
        h[k++] = s[i];
      }
      // The upper pass ends by pushing s[0] again, so the last entry is left out.
      List<Pt> r = new List<Pt>( k - 1 );
      for ( int i = 0; i < k - 1; i++ ) r.Add( h[i] );
      return r;
    }

    private static double Cross( Pt o, Pt a, Pt b )
    {
      // This is positive when o, a, b turn counter-clockwise in y-up axes.
      return ( a.X - o.X ) * ( b.Y - o.Y ) - ( a.Y - o.Y ) * ( b.X - o.X );
    }

    /// <summary>
    /// The input must be an ordered convex hull. Every edge direction is tried, which is O(n²).
    /// aShort and aLong stay 0 when no edge is usable.
    /// </summary>
    public static Pt[] MinAreaRect( List<Pt> aHull, out double aShort, out double aLong )
    {
      aShort = aLong = 0;
      int n = aHull.Count;
      if ( n == 0 ) return new Pt[4];
      if ( n == 1 ) { Pt p = aHull[0]; return new Pt[] { p, p, p, p }; }

      double best = double.MaxValue;
      Pt[] bestBox = null;

      for ( int i = 0; i < n; i++ )
      {
        Pt p0 = aHull[i], p1 = aHull[(i + 1) % n];
        double dx = p1.X - p0.X, dy = p1.Y - p0.Y;
        double len = Math.Sqrt( dx * dx + dy * dy );
        // Repeated points give zero-length edges, which have no direction.
        if ( len < 1e-12 ) continue;
        dx /= len; dy /= len;

        double minU = double.MaxValue, maxU = double.MinValue, minV = double.MaxValue, maxV = double.MinValue;
        foreach ( Pt p in aHull )
        {
          // u runs along the edge and v along its normal (-dy, dx). For the square
          // (0,0),(2,0),(2,2),(0,2), the first edge gives u and v in 0..2, area 4 and sides 2 and
          // 2.
          double u = p.X * dx + p.Y * dy, v = -p.X * dy + p.Y * dx;
          if ( u < minU ) minU = u;
          if ( u > maxU ) maxU = u;
          if ( v < minV ) minV = v;
          if ( v > maxV ) maxV = v;
        }

        double area = ( maxU - minU ) * ( maxV - minV );
        // A new box must beat the best by more than 1e-9, so the first of several equal-area edges
        // wins.
        if ( area < best - 1e-9 )
        {
          best = area;
          // Each corner maps back as u*(dx,dy) + v*(-dy,dx).
          bestBox = new Pt[]
          {
            new Pt(minU * dx - minV * dy, minU * dy + minV * dx),
            new Pt(maxU * dx - minV * dy, maxU * dy + minV * dx),
            new Pt(maxU * dx - maxV * dy, maxU * dy + maxV * dx),
            new Pt(minU * dx - maxV * dy, minU * dy + maxV * dx),
          };
          double w = maxU - minU, h = maxV - minV;
          aShort = Math.Min( w, h ); aLong = Math.Max( w, h );
        }
      }

      // This is reached only when every edge had zero length.
      if ( bestBox == null ) { Pt p = aHull[0]; return new Pt[] { p, p, p, p }; }
      return bestBox;
    }

    /// <summary>
    /// Exactly four points are needed. With y pointing down, the order is top-left, top-right,
    /// bottom-right, bottom-left, chosen by the lower Y within each pair of smallest and largest X.
    /// </summary>
    public static Pt[] OrderBox( Pt[] aBox )
    {
      List<Pt> s = new List<Pt>( aBox );
      s.Sort( ( a, b ) => a.X.CompareTo( b.X ) );
      int i0, i3, i1, i2;
      if ( s[1].Y > s[0].Y ) { i0 = 0; i3 = 1; } else { i0 = 1; i3 = 0; }
      if ( s[3].Y > s[2].Y ) { i1 = 2; i2 = 3; } else { i1 = 3; i2 = 2; }
      return new Pt[] { s[i0], s[i1], s[i2], s[i3] };
    }

    public static Pt[] Expand( Pt[] aBox, double d )
    {
      double cx = 0, cy = 0;
      foreach ( Pt p in aBox ) { cx += p.X; cy += p.Y; }
      cx /= 4; cy /= 4;

      double ax = aBox[1].X - aBox[0].X, ay = aBox[1].Y - aBox[0].Y;
      double alen = Math.Sqrt( ax * ax + ay * ay );
      double bx = aBox[3].X - aBox[0].X, by = aBox[3].Y - aBox[0].Y;
      double blen = Math.Sqrt( bx * bx + by * by );
      // A degenerate side falls back to the x axis, or to a perpendicular of the first axis.
      if ( alen > 0 ) { ax /= alen; ay /= alen; } else { ax = 1; ay = 0; }
      if ( blen > 0 ) { bx /= blen; by /= blen; } else { bx = -ay; by = ax; }

      // For box (0,0),(4,0),(4,2),(0,2) and d = 1, this gives (-1,-1),(5,-1),(5,3),(-1,3). A
      // negative d shrinks the box.
      double hx = alen / 2 + d, hy = blen / 2 + d;
      return new Pt[]
      {
        new Pt( cx - ax * hx - bx * hy, cy - ay * hx - by * hy ),
        new Pt( cx + ax * hx - bx * hy, cy + ay * hx - by * hy ),
        new Pt( cx + ax * hx + bx * hy, cy + ay * hx + by * hy ),
        new Pt( cx - ax * hx + bx * hy, cy - ay * hx + by * hy ),
      };
    }

    public static double Dist( Pt a, Pt b )
    {
      double dx = a.X - b.X, dy = a.Y - b.Y;
      return Math.Sqrt( dx * dx + dy * dy );
    }

    /// <summary>
    /// Finds h with x = (h0 u + h1 v + h2)/(h6 u + h7 v + 1), and y likewise with h3..h5, mapping
    /// each aDst (u,v) to its aSrc (x,y). h8 is fixed at 1.
    /// </summary>
    public static double[] InversePerspective( Pt[] aSrc, Pt[] aDst )
    {
      double[,] A = new double[8, 9];
      for ( int i = 0; i < 4; i++ )
      {
        double u = aDst[i].X, v = aDst[i].Y, x = aSrc[i].X, y = aSrc[i].Y;
        A[i, 0] = u; A[i, 1] = v; A[i, 2] = 1; A[i, 6] = -u * x; A[i, 7] = -v * x; A[i, 8] = x;
        A[i + 4, 3] = u; A[i + 4, 4] = v; A[i + 4, 5] = 1; A[i + 4, 6] = -u * y; A[i + 4, 7] = -v * y; A[i + 4, 8] = y;
      }
      // Gauss-Jordan elimination with partial pivoting leaves A diagonal.
      for ( int k = 0; k < 8; k++ )
      {
        int m = k;
        for ( int r = k + 1; r < 8; r++ ) if ( Math.Abs( A[r, k] ) > Math.Abs( A[m, k] ) ) m = r;
        // A near-zero pivot means there is no unique solution, so null is returned.
        if ( Math.Abs( A[m, k] ) < 1e-12 ) return null;
        if ( m != k ) for ( int c = 0; c < 9; c++ ) { double t = A[k, c]; A[k, c] = A[m, c]; A[m, c] = t; }
        for ( int r = 0; r < 8; r++ )
        {
          if ( r == k ) continue;
          double f = A[r, k] / A[k, k];
          if ( f == 0 ) continue;
          // Columns before k in row k are already zero, so the loop can start at k.
          for ( int c = k; c < 9; c++ ) A[r, c] -= f * A[k, c];
        }
      }
      double[] h = new double[9];
      for ( int i = 0; i < 8; i++ ) h[i] = A[i, 8] / A[i, i];
      h[8] = 1;
      return h;
    }
  }
}
