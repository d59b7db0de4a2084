/*
 * Integer four-component vector that adds H to the X, Y and Z of MCIntVector3, with the same
 * long-widened products and null-argument checks. Its methods are new declarations beside the
 * non-virtual ones of MCIntVector3, not overrides. A call made through an MCIntVector3 reference
 * therefore runs the three-component code and ignores H, and so does Dot when given an argument
 * typed MCIntVector3. No Cross is declared here, so the inherited one returns an MCIntVector3.
 */
using System;

namespace SybeTia.CLib.Models
{
    public class MCIntVector4 : MCIntVector3
    {
        public MCIntVector4() { }


        public MCIntVector4(int x, int y, int z, int h)
          : base(x, y, z)
        {
            this.H = h;
        }


        public int H { get; set; }


        public MCIntVector4 Copy() => new MCIntVector4(this.X, this.Y, this.Z, this.H);


        /// <summary>
        /// All four products are summed in long, e.g. (1,2,3,4)·(1,1,1,1) = 1 + 2 + 3 + 4 = 10.
        /// </summary>
        public long Dot(MCIntVector4 other)
        {
            if (other == null)
                throw new ArgumentNullException(nameof(other));

            return (long)this.X * (long)other.X + (long)this.Y * (long)other.Y + (long)this.Z * (long)other.Z + (long)this.H * (long)other.H;
        }


        /// <summary>
        /// (1,1,1,1) gives 4, the square of length 2.
        /// </summary>
        public long LengthSquared() => (long)this.X * (long)this.X + (long)this.Y * (long)this.Y + (long)this.Z * (long)this.Z + (long)this.H * (long)this.H;


        public MCVector4 ToDouble() => new MCVector4((double)this.X, (double)this.Y, (double)this.Z, (double)this.H);


        /// <summary>
        /// Each component truncates toward zero, e.g. H values 5 and 0 give 2.
        /// </summary>
        public MCIntVector4 Midpoint(MCIntVector4 other)
        {
            if (other == null)
                throw new ArgumentNullException(nameof(other));

            return new MCIntVector4((this.X + other.X) / 2, (this.Y + other.Y) / 2, (this.Z + other.Z) / 2, (this.H + other.H) / 2);
        }


        public bool Equals(MCIntVector4 other) => other != null && this.X == other.X && this.Y == other.Y && this.Z == other.Z && this.H == other.H;


        /// <summary>
        /// Differences and squares are taken in long, so they do not overflow before the square
        /// root. The result is rounded to the nearest integer.
        /// </summary>
        public static int Distance(MCIntVector4 a, MCIntVector4 b)
        {
            if (a == null)
                throw new ArgumentNullException(nameof(a));

            if (b == null)
                throw new ArgumentNullException(nameof(b));

            long num1 = (long)a.X - b.X;
            long num2 = (long)a.Y - b.Y;
            long num3 = (long)a.Z - b.Z;
            long num4 = (long)a.H - b.H;
            return (int)Math.Round(Math.Sqrt((double)(num1 * num1 + num2 * num2 + num3 * num3 + num4 * num4)));
        }
    }
}
