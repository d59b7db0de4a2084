using System;

namespace SybeTia.CLib.Models
{
    public class MCIntVector3 : MCIntVector
    {
        public MCIntVector3() { }


        public MCIntVector3(int x, int y, int z)
          : base(x, y)
        {
            this.Z = z;
        }


        public int Z { get; set; }


        public MCIntVector3 Copy() => new MCIntVector3(this.X, this.Y, this.Z);


        /// <summary>
        /// Each product is taken in long, e.g. (3,4,5)·(1,2,3) = 3 + 8 + 15 = 26.
        /// </summary>
        public long Dot(MCIntVector3 other)
        {
            if (other == null)
                throw new ArgumentNullException(nameof(other));

            return (long)this.X * (long)other.X + (long)this.Y * (long)other.Y + (long)this.Z * (long)other.Z;
        }


        /// <summary>
        /// Same as Dot with itself and with no square root taken: (3,4,0) gives 9 + 16 + 0 = 25,
        /// the square of length 5.
        /// </summary>
        public long LengthSquared() => (long)this.X * (long)this.X + (long)this.Y * (long)this.Y + (long)this.Z * (long)this.Z;


        /// <summary>
        /// Each term is computed in long and the difference is cast back to int. For example,
        /// (1,0,0)×(0,1,0) gives (0,0,1).
        /// </summary>
        public MCIntVector3 Cross(MCIntVector3 other)
        {
            if (other == null)
                throw new ArgumentNullException(nameof(other));

            return new MCIntVector3((int)((long)this.Y * (long)other.Z - (long)this.Z * (long)other.Y), (int)((long)this.Z * (long)other.X - (long)this.X * (long)other.Z), (int)((long)this.X * (long)other.Y - (long)this.Y * (long)other.X));
        }


        public MCVector3 ToDouble() => new MCVector3((double)this.X, (double)this.Y, (double)this.Z);


        /// <summary>
        /// Integer division truncates toward zero: (1,2,3) and (2,2,-4) give (1,2,0), since 3/2 is
        /// 1 and -1/2 is 0.
        /// </summary>
        public MCIntVector3 Midpoint(MCIntVector3 other)
        {
            if (other == null)
                throw new ArgumentNullException(nameof(other));

            return new MCIntVector3((this.X + other.X) / 2, (this.Y + other.Y) / 2, (this.Z + other.Z) / 2);
        }


        /// <summary>
        /// Compares all three components, and a null argument yields false rather than throwing.
        /// </summary>
        public bool Equals(MCIntVector3 other) => other != null && this.X == other.X && this.Y == other.Y && this.Z == other.Z;


        /// <summary>
        /// Differences and squares are taken in long, so they do not overflow before Sqrt. The
        /// result is rounded, for example (0,0,0) to (1,1,1) gives sqrt(3) ≈ 1.73, which becomes 2.
        /// </summary>
        public static int Distance(MCIntVector3 a, MCIntVector3 b)
        {
            if (a == null)
                throw new ArgumentNullException(nameof(a));

            if (b == null)
                throw new ArgumentNullException(nameof(b));

            long num1 = (long)a.X - b.X;
            long num2 = (long)a.Y - b.Y;
            long num3 = (long)a.Z - b.Z;
            return (int)Math.Round(Math.Sqrt((double)(num1 * num1 + num2 * num2 + num3 * num3)));
        }
    }
}
