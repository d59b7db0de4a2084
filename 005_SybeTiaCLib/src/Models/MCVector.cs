using System;

namespace SybeTia.CLib.Models
{
    /// <summary>
    /// 2D double vector. No method changes this instance; results are always new objects.
    /// </summary>
    public class MCVector
    {
        /// <summary>
        /// Construtor padrão.
        /// </summary>
        public MCVector() { }

        /// <summary>
        /// Construtor com valores.
        /// </summary>
        public MCVector(double x, double y)
        {
            X = x;
            Y = y;
        }

        /// <summary>
        /// Componente X do vetor.
        /// </summary>
        public double X { get; set; }

        /// <summary>
        /// Componente Y do vetor.
        /// </summary>
        public double Y { get; set; }

        /// <summary>
        /// Retorna uma cópia deste vetor.
        /// </summary>
        public MCVector Copy()
        {
            return new MCVector(X, Y);
        }

        /// <summary>
        /// Produto escalar (Dot Product) com outro vetor.
        /// </summary>
        public double Dot(MCVector other)
        {
            // A null argument throws ArgumentNullException here and in the other two-vector
            // operations.
            if (other == null)
                throw new ArgumentNullException(nameof(other));

            return (X * other.X) + (Y * other.Y);
        }

        /// <summary>
        /// Calcula o comprimento (magnitude/norma) do vetor.
        /// </summary>
        public double Magnitude()
        {
            return Math.Sqrt(X * X + Y * Y);
        }

        /// <summary>
        /// Retorna uma versão normalizada (unitário) deste vetor.
        /// </summary>
        public MCVector Normalize()
        {
            double m = Magnitude();
            // A zero-length vector returns (0, 0) instead of NaN components from dividing by zero.
            if (m != 0)
            {
                return new MCVector(X / m, Y / m);
            }
            return new MCVector(0, 0);
        }

        /// <summary>
        /// Ângulo entre este vetor e outro, em radianos.
        /// </summary>
        public double AngleTo(MCVector other)
        {
            if (other == null)
                throw new ArgumentNullException(nameof(other));

            double magProduct = Magnitude() * other.Magnitude();
            // The angle with a zero-length vector is defined as 0 rather than NaN.
            if (magProduct == 0)
                return 0;

            // Rounding can push this slightly past ±1, where Math.Acos returns NaN. After the
            // clamp the result lies in [0, π].
            double cos = Dot(other) / magProduct;
            // Clampar para evitar erros de precisão
            cos = Math.Max(-1.0, Math.Min(1.0, cos));

            return Math.Acos(cos);
        }

        /// <summary>
        /// Ponto médio entre este vetor e outro.
        /// </summary>
        public MCVector Midpoint(MCVector other)
        {
            if (other == null)
                throw new ArgumentNullException(nameof(other));

            // Example: (0, 0) and (3, 4) give (1.5, 2).
            return new MCVector((X + other.X) / 2.0, (Y + other.Y) / 2.0);
        }

        /// <summary>
        /// Verifica se este vetor é igual a outro.
        /// </summary>
        public bool Equals(MCVector other)
        {
            // Exact comparison with no tolerance. This overloads rather than overrides
            // object.Equals, so == and hash collections still compare references.
            if (other == null)
                return false;
            return this.X == other.X && this.Y == other.Y;
        }

        /// <summary>
        /// Calcula a distância entre dois vetores.
        /// </summary>
        public static double Distance(MCVector a, MCVector b)
        {
            if (a == null)
                throw new ArgumentNullException(nameof(a));
            if (b == null)
                throw new ArgumentNullException(nameof(b));

            double dx = a.X - b.X;
            double dy = a.Y - b.Y;
            // Example: (0, 0) to (3, 4) is 5.
            return Math.Sqrt((dx * dx) + (dy * dy));
        }
    }
    
    /// <summary>
    /// 3D vector over MCVector. Its same-named methods hide the MCVector ones, so through an
    /// MCVector reference only X and Y are used.
    /// </summary>
    public class MCVector3 : MCVector
    {
        /// <summary>
        /// Construtor padrão.
        /// </summary>
        public MCVector3() { }

        /// <summary>
        /// Construtor com valores.
        /// </summary>
        public MCVector3(double x, double y, double z) : base(x, y)
        {
            Z = z;
        }

        /// <summary>
        /// Componente Z do vetor.
        /// </summary>
        public double Z { get; set; }

        /// <summary>
        /// Retorna uma cópia deste vetor.
        /// </summary>
        public MCVector3 Copy()
        {
            return new MCVector3(X, Y, Z);
        }

        /// <summary>
        /// Produto escalar (Dot Product) com outro vetor.
        /// </summary>
        public double Dot(MCVector3 other)
        {
            if (other == null)
                throw new ArgumentNullException(nameof(other));

            return (X * other.X) + (Y * other.Y) + (Z * other.Z);
        }

        /// <summary>
        /// Produto vetorial (Cross Product) com outro vetor.
        /// </summary>
        public MCVector3 Cross(MCVector3 other)
        {
            if (other == null)
                throw new ArgumentNullException(nameof(other));

            // Example: (1, 0, 0) × (0, 1, 0) = (0, 0, 1); swapping the operands flips the sign.
            return new MCVector3(
                Y * other.Z - Z * other.Y,
                Z * other.X - X * other.Z,
                X * other.Y - Y * other.X
            );
        }

        /// <summary>
        /// Calcula o comprimento (magnitude/norma) do vetor.
        /// </summary>
        public double Magnitude()
        {
            return Math.Sqrt(X * X + Y * Y + Z * Z);
        }

        /// <summary>
        /// Retorna uma versão normalizada (unitário) deste vetor.
        /// </summary>
        public MCVector3 Normalize()
        {
            double m = Magnitude();
            // A zero-length vector returns (0, 0, 0), as in MCVector.
            if (m != 0)
            {
                return new MCVector3(X / m, Y / m, Z / m);
            }
            return new MCVector3(0, 0, 0);
        }

        /// <summary>
        /// Ângulo entre este vetor e outro, em radianos.
        /// </summary>
        public double AngleTo(MCVector3 other)
        {
            if (other == null)
                throw new ArgumentNullException(nameof(other));

            double magProduct = Magnitude() * other.Magnitude();
            if (magProduct == 0)
                return 0;

            double cos = Dot(other) / magProduct;
            // Clampar para evitar erros de precisão
            cos = Math.Max(-1.0, Math.Min(1.0, cos));

            return Math.Acos(cos);
        }

        /// <summary>
        /// Verifica a relação angular entre este vetor e outro: paralelo, perpendicular ou oblíquo.
        /// </summary>
        /// <param name="other">Outro vetor para comparar</param>
        /// <param name="toleranceDeg">Tolerância em graus (padrão 1°)</param>
        public Const.MCVectorRelation_e RelationTo(MCVector3 other, double toleranceDeg = 1.0)
        {
            if (other == null) throw new ArgumentNullException(nameof(other));

            // With the default 1°, tol = sin(1°) ≈ 0.01745.
            double tol = Math.Sin(toleranceDeg * Math.PI / 180.0);

            var a = this.Normalize();
            var b = other.Normalize();

            // Normalize returns exact zeros for a zero-length input, so this exact test catches
            // it.
            if (a.Magnitude() == 0 || b.Magnitude() == 0)
                return Const.MCVectorRelation_e.Oblique; // vetor zero ? oblíquo

            // For unit vectors the dot product is the cosine of the angle between them.
            double dot = a.Dot(b);
            // Parallel accepts |cos| ≥ cos(toleranceDeg), within toleranceDeg either side of 0°
            // or 180°. Perpendicular accepts |cos| ≤ tol, exactly 90° ±
            // toleranceDeg. From 45° upward the two bands meet, and Parallel wins because it is
            // tested first.
            dot = Math.Max(-1.0, Math.Min(1.0, dot));

            // Paralelo se |dot| ~ 1
            if (Math.Abs(dot) >= Math.Cos(toleranceDeg * Math.PI / 180.0))
                return Const.MCVectorRelation_e.Parallel;

            // Perpendicular se dot ~ 0
            if (Math.Abs(dot) <= tol)
                return Const.MCVectorRelation_e.Perpendicular;

            // Reached for angles between the two bands.
            return Const.MCVectorRelation_e.Oblique;
        }

        /// <summary>
        /// Ponto médio entre este vetor e outro.
        /// </summary>
        public MCVector3 Midpoint(MCVector3 other)
        {
            if (other == null)
                throw new ArgumentNullException(nameof(other));

            return new MCVector3(
                (X + other.X) / 2.0,
                (Y + other.Y) / 2.0,
                (Z + other.Z) / 2.0
            );
        }

        /// <summary>
        /// Verifica se este vetor é igual a outro.
        /// </summary>
        public bool Equals(MCVector3 other)
        {
            if (other == null) return false;
            return this.X == other.X && this.Y == other.Y && this.Z == other.Z;
        }

        /// <summary>
        /// Calcula a distância entre dois vetores.
        /// </summary>
        public static double Distance(MCVector3 a, MCVector3 b)
        {
            if (a == null)
                throw new ArgumentNullException(nameof(a));
            if (b == null)
                throw new ArgumentNullException(nameof(b));

            double dx = a.X - b.X;
            double dy = a.Y - b.Y;
            double dz = a.Z - b.Z;
            return Math.Sqrt(dx * dx + dy * dy + dz * dz);
        }
    }
    
    /// <summary>
    /// 4D vector; H enters dot product, magnitude, angle and distance exactly like the other
    /// components, with no division by H.
    /// </summary>
    public class MCVector4 : MCVector3
    {
        /// <summary>
        /// Construtor padrão.
        /// </summary>
        public MCVector4() { }

        /// <summary>
        /// Construtor com valores.
        /// </summary>
        public MCVector4(double x, double y, double z, double h) : base(x, y, z)
        {
            H = h;
        }

        /// <summary>
        /// Componente H do vetor.
        /// </summary>
        public double H { get; set; }

        /// <summary>
        /// Retorna uma cópia deste vetor.
        /// </summary>
        public MCVector4 Copy()
        {
            return new MCVector4(X, Y, Z, H);
        }

        /// <summary>
        /// Produto escalar (Dot Product) com outro vetor.
        /// </summary>
        public double Dot(MCVector4 other)
        {
            if (other == null)
                throw new ArgumentNullException(nameof(other));

            // base.Dot resolves to MCVector3.Dot, so this sums all four products.
            return base.Dot(other) + H * other.H;
        }

        /// <summary>
        /// Calcula o comprimento (magnitude/norma) do vetor.
        /// </summary>
        /// <returns>Comprimento total do vetor</returns>
        public double Magnitude()
        {
            // Example: (1, 2, 2, 4) has magnitude 5.
            return Math.Sqrt(X * X + Y * Y + Z * Z + H * H);
        }

        /// <summary>
        /// Retorna uma versão normalizada (unitário) deste vetor.
        /// </summary>
        public MCVector4 Normalize()
        {
            double m = Magnitude();
            if (m != 0)
            {
                return new MCVector4(X / m, Y / m, Z / m, H / m);
            }
            return new MCVector4(0, 0, 0, 0);
        }

        /// <summary>
        /// Ângulo entre este vetor e outro, em radianos.
        /// </summary>
        public double AngleTo(MCVector4 other)
        {
            if (other == null)
                throw new ArgumentNullException(nameof(other));

            double magProduct = Magnitude() * other.Magnitude();
            if (magProduct == 0)
                return 0; // Se algum vetor é nulo, ângulo 0

            double cos = Dot(other) / magProduct;
            // Clampar para evitar erros de precisão
            cos = Math.Max(-1.0, Math.Min(1.0, cos));

            return Math.Acos(cos);
        }

        /// <summary>
        /// Ponto médio entre este vetor e outro.
        /// </summary>
        public MCVector4 Midpoint(MCVector4 other)
        {
            if (other == null)
                throw new ArgumentNullException(nameof(other));

            return new MCVector4(
                (this.X + other.X) / 2.0,
                (this.Y + other.Y) / 2.0,
                (this.Z + other.Z) / 2.0,
                (this.H + other.H) / 2.0
            );
        }

        /// <summary>
        /// Verifica se este vetor é igual a outro.
        /// </summary>
        public bool Equals(MCVector4 other)
        {
            if (other == null)
                return false;
            return this.X == other.X && this.Y == other.Y && this.Z == other.Z && this.H == other.H;
        }

        /// <summary>
        /// Calcula a distância entre dois vetores.
        /// </summary>
        public static double Distance(MCVector4 a, MCVector4 b)
        {
            if (a == null)
                throw new ArgumentNullException(nameof(a));
            if (b == null)
                throw new ArgumentNullException(nameof(b));

            double dx = a.X - b.X;
            double dy = a.Y - b.Y;
            double dz = a.Z - b.Z;
            double dh = a.H - b.H;
            return Math.Sqrt(dx * dx + dy * dy + dz * dz + dh * dh);
        }
    }
    
    /// <summary>
    /// Integer 2D vector; Dot and LengthSquared return long.
    /// </summary>
    public class MCIntVector
    {
        /// <summary>
        /// Construtor padrão.
        /// </summary>
        public MCIntVector() { }

        /// <summary>
        /// Construtor com valores.
        /// </summary>
        public MCIntVector(int x, int y) 
        { 
            X = x; 
            Y = y; 
        }

        /// <summary>
        /// Componente X do vetor.
        /// </summary>
        public int X { get; set; }

        /// <summary>
        /// Componente Y do vetor.
        /// </summary>
        public int Y { get; set; }

        /// <summary>
        /// Retorna uma cópia deste vetor.
        /// </summary>
        public MCIntVector Copy()
        {
            return new MCIntVector(X, Y);
        }

        /// <summary>
        /// Produto escalar (Dot Product) com outro vetor.
        /// </summary>
        public long Dot(MCIntVector other)
        {
            if (other == null)
                throw new ArgumentNullException(nameof(other));

            // Casting before multiplying keeps products exact: 50000 * 50000 = 2,500,000,000
            // exceeds int but fits in long.
            return (long)X * other.X + (long)Y * other.Y;
        }

        /// <summary>
        /// Calcula o comprimento quadrático do vetor (X² + Y²).
        /// </summary>
        public long LengthSquared()
        {
            return (long)X * X + (long)Y * Y;
        }

        /// <summary>
        /// Converte este MCIntVector para MCVector (double).
        /// </summary>
        public MCVector ToDouble()
        {
            // Exact conversion, since every int is representable as a double.
            return new MCVector(X, Y);
        }

        /// <summary>
        /// Ponto médio entre este vetor e outro.
        /// </summary>
        public MCIntVector Midpoint(MCIntVector other)
        {
            if (other == null)
                throw new ArgumentNullException(nameof(other));

            // Integer division truncates toward zero: (1, 1) and (2, -2) give (1, 0).
            return new MCIntVector(
                (X + other.X) / 2,
                (Y + other.Y) / 2
            );
        }

        /// <summary>
        /// Verifica se este vetor é igual a outro.
        /// </summary>
        public bool Equals(MCIntVector other)
        {
            if (other == null)
                return false;
            return this.X == other.X && this.Y == other.Y;
        }

        /// <summary>
        /// Calcula a distância entre dois vetores.
        /// </summary>
        public static int Distance(MCIntVector a, MCIntVector b)
        {
            if (a == null)
                throw new ArgumentNullException(nameof(a));
            if (b == null)
                throw new ArgumentNullException(nameof(b));

            int dx = a.X - b.X;
            int dy = a.Y - b.Y;
            // The true distance is rounded to the nearest int: (0, 0) to (1, 1) is √2 ≈ 1.414,
            // returned as 1.
            return (int)Math.Round(Math.Sqrt(dx * dx + dy * dy));
        }
    }
}
