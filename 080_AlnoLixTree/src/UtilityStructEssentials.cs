using System;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Stores an 4-byte integer value which may be null.
	/// </summary>
	public struct IntValue
	{
		#region private

		/// <summary>
		/// The value and the null flag are kept apart, so a null value still holds a number, and
		/// default(IntValue) is 0 and not null.
		/// </summary>
		private int m_Member;
		private bool m_Null;

		#endregion

		/// <summary>
		/// The default value for initialization or if value is not present.
		/// </summary>
		/// <value>
		/// Type: <see cref="int"/><br></br>
		/// Default: 0
		/// </value>
		internal static int DefaultValue 
		{
			get
			{
				return 0;
			}
		}

		#region construction

		/// <summary>
		/// Initializes a new instance of class <i>IntValue</i> to a specified value together
		/// with a <see cref="Null"/> property value.
		/// </summary>
		/// <param name="Value">The value for initialization.</param>
		/// <param name="Null">The <see cref="Null"/> property value to set.</param>
		public IntValue(int Value, bool Null)
		{
			// The value is stored even when Null is true, and it shows again if the flag is
			// cleared.
			m_Member = Value;
			m_Null = Null;
		}

		/// <summary>
		/// Sets the <see cref="Null"/> property to <c>true</c>.
		/// </summary>
		public void SetNull()
		{
			// Only the flag is set; Value keeps returning the old number.
			m_Null = true;
		}

		#endregion

		#region properties

		/// <summary>
		/// Determines if this struct contains a <b>null</b> value.
		/// </summary>
		/// <value>
		/// Type: <see cref="bool"/><br></br>
		/// Default: <c>false</c>
		/// </value>
		public bool Null
		{
			get
			{
				return m_Null;
			}
			set
			{
				m_Null = value;
			}
		}

		/// <summary>
		/// The value in this struct which may be <b>null</b>.
		/// </summary>
		/// <value>
		/// Type: <see cref="int"/><br></br>
		/// </value>
		public int Value
		{
			get 
			{
				return m_Member; 
			}
			set 
			{
				m_Member = value; 
				// Setting a value always clears the null flag.
				m_Null = false; 
			}
		}

		#endregion

		#region operations

		/// <summary>
		/// Validates if object is a <see cref="IntValue"/> object and is similar with this object.
		/// </summary>
		/// <param name="obj">The object to test.</param>
		/// <returns><c>true</c> if similar object, otherwise <c>false</c>.</returns>
		public override bool Equals(object obj)
		{
			if (obj != null && obj.GetType() == this.GetType())
			{
				if (this.Null == ((IntValue)obj).Null)
				{
					// Two nulls are equal whatever numbers they hold, so new IntValue(5,true)
					// equals new IntValue(7,true).
					if (this.Null) return true;
					return this.Value == ((IntValue)obj).Value;
				}
			}
			return false;
		}

		public static IntValue NullValue
		{
			get
			{
				return new IntValue(0,true);
			}
		}
		/// <summary>
		/// Returns the hash code.
		/// </summary>
		/// <returns>Hash code to identify this object.</returns>
		public override int GetHashCode()
		{
			return m_Null ? 0 : m_Member.GetHashCode();
		}

		#endregion

	}

	/// <summary>
	/// Stores a boolean value which may be null.
	/// </summary>
	public struct BoolValue
	{
		#region private

		/// <summary>
		/// default(BoolValue) is false and not null, the same as an explicit false.
		/// </summary>
		private bool m_Member;
		private bool m_Null;

		#endregion

		/// <summary>
		/// The default value for initialization or if value is not present.
		/// </summary>
		/// <value>
		/// Type: <see cref="bool"/><br></br>
		/// Default: <c>false</c>
		/// </value>
		internal static bool DefaultValue 
		{
			get
			{
				return false;
			}
		}

		#region construction

		/// <summary>
		/// Initializes a new instance of class <i>BoolValue</i> to a specified value together
		/// with a <see cref="Null"/> property value.
		/// </summary>
		/// <param name="Value">The value for initialization.</param>
		/// <param name="Null">The <see cref="Null"/> property value to set.</param>
		public BoolValue(bool Value, bool Null)
		{
			m_Member = Value;
			m_Null = Null;
		}

		/// <summary>
		/// Sets the <see cref="Null"/> property to <c>true</c>.
		/// </summary>
		public void SetNull()
		{
			m_Null = true;
		}

		#endregion

		#region properties

		/// <summary>
		/// Determines if this struct contains a <b>null</b> value.
		/// </summary>
		/// <value>
		/// Type: <see cref="bool"/><br></br>
		/// Default: <c>false</c>
		/// </value>
		public bool Null
		{
			get
			{
				return m_Null;
			}
			set
			{
				m_Null = value;
			}
		}

		/// <summary>
		/// The value in this struct which may be <b>null</b>.
		/// </summary>
		/// <value>
		/// Type: <see cref="bool"/><br></br>
		/// </value>
		public bool Value
		{
			get 
			{
				return m_Member; 
			}
			set 
			{
				m_Member = value; 
				m_Null = false; 
			}
		}

		#endregion

		#region operations

		/// <summary>
		/// Validates if object is a <see cref="BoolValue"/> object and is similar with this object.
		/// </summary>
		/// <param name="obj">The object to test.</param>
		/// <returns><c>true</c> if similar object, otherwise <c>false</c>.</returns>
		public override bool Equals(object obj)
		{
			if (obj != null && obj.GetType() == this.GetType())
			{
				if (this.Null == ((BoolValue)obj).Null)
				{
					// Two nulls are equal whatever they hold.
					if (this.Null) return true;
					return this.Value == ((BoolValue)obj).Value;
				}
			}
			return false;
		}

		public static BoolValue NullValue
		{
			get
			{
				return new BoolValue(false,true);
			}
		}
		/// <summary>
		/// Returns the hash code.
		/// </summary>
		/// <returns>Hash code to identify this object.</returns>
		public override int GetHashCode()
		{
			return m_Null ? 0 : m_Member.GetHashCode();
		}

		#endregion

	}

	/// <summary>
	/// Stores an 8-byte integer value which may be null.
	/// </summary>
	public struct Int64Value
	{
		#region private

		/// <summary>
		/// Same layout as IntValue for 64-bit numbers; default is 0 and not null.
		/// </summary>
		private long m_Member;
		private bool m_Null;

		#endregion

		/// <summary>
		/// The default value for initialization or if value is not present.
		/// </summary>
		/// <value>
		/// Type: <see cref="long"/><br></br>
		/// Default: 0
		/// </value>
		internal static long DefaultValue 
		{
			get
			{
				return 0;
			}
		}

		#region construction

		/// <summary>
		/// Initializes a new instance of class <i>Int64Value</i> to a specified value together
		/// with a <see cref="Null"/> property value.
		/// </summary>
		/// <param name="Value">The value for initialization.</param>
		/// <param name="Null">The <see cref="Null"/> property value to set.</param>
		public Int64Value(long Value, bool Null)
		{
			m_Member = Value;
			m_Null = Null;
		}

		/// <summary>
		/// Sets the <see cref="Null"/> property to <c>true</c>.
		/// </summary>
		public void SetNull()
		{
			m_Null = true;
		}

		#endregion

		#region properties

		/// <summary>
		/// Determines if this struct contains a <b>null</b> value.
		/// </summary>
		/// <value>
		/// Type: <see cref="bool"/><br></br>
		/// Default: <c>false</c>
		/// </value>
		public bool Null
		{
			get
			{
				return m_Null;
			}
			set
			{
				m_Null = value;
			}
		}

		/// <summary>
		/// The value in this struct which may be <b>null</b>.
		/// </summary>
		/// <value>
		/// Type: <see cref="long"/><br></br>
		/// </value>
		public long Value
		{
			get 
			{
				return m_Member; 
			}
			set 
			{
				m_Member = value; 
				m_Null = false; 
			}
		}

		#endregion

		#region operations

		/// <summary>
		/// Validates if object is a <see cref="Int64Value"/> object and is similar with this object.
		/// </summary>
		/// <param name="obj">The object to test.</param>
		/// <returns><c>true</c> if similar object, otherwise <c>false</c>.</returns>
		public override bool Equals(object obj)
		{
			if (obj != null && obj.GetType() == this.GetType())
			{
				if (this.Null == ((Int64Value)obj).Null)
				{
					// Nulls are equal whatever number they hold.
					if (this.Null) return true;
					return this.Value == ((Int64Value)obj).Value;
				}
			}
			return false;
		}

		public static Int64Value NullValue
		{
			get
			{
				return new Int64Value(0,true);
			}
		}
		/// <summary>
		/// Returns the hash code.
		/// </summary>
		/// <returns>Hash code to identify this object.</returns>
		public override int GetHashCode()
		{
			return m_Null ? 0 : m_Member.GetHashCode();
		}

		#endregion

	}

	/// <summary>
	/// Stores an 8-byte integer value which may be null.
	/// </summary>
	public struct LongValue
	{
		#region private

		/// <summary>
		/// Same as Int64Value; both types hold a long with the same rules.
		/// </summary>
		private long m_Member;
		private bool m_Null;

		#endregion

		/// <summary>
		/// The default value for initialization or if value is not present.
		/// </summary>
		/// <value>
		/// Type: <see cref="long"/><br></br>
		/// Default: 0
		/// </value>
		internal static long DefaultValue 
		{
			get
			{
				return 0;
			}
		}

		#region construction

		/// <summary>
		/// Initializes a new instance of class <i>LongValue</i> to a specified value together
		/// with a <see cref="Null"/> property value.
		/// </summary>
		/// <param name="Value">The value for initialization.</param>
		/// <param name="Null">The <see cref="Null"/> property value to set.</param>
		public LongValue(long Value, bool Null)
		{
			m_Member = Value;
			m_Null = Null;
		}

		/// <summary>
		/// Sets the <see cref="Null"/> property to <c>true</c>.
		/// </summary>
		public void SetNull()
		{
			m_Null = true;
		}

		#endregion

		#region properties

		/// <summary>
		/// Determines if this struct contains a <b>null</b> value.
		/// </summary>
		/// <value>
		/// Type: <see cref="bool"/><br></br>
		/// Default: <c>false</c>
		/// </value>
		public bool Null
		{
			get
			{
				return m_Null;
			}
			set
			{
				m_Null = value;
			}
		}

		/// <summary>
		/// The value in this struct which may be <b>null</b>.
		/// </summary>
		/// <value>
		/// Type: <see cref="long"/><br></br>
		/// </value>
		public long Value
		{
			get 
			{
				return m_Member; 
			}
			set 
			{
				m_Member = value; 
				m_Null = false; 
			}
		}

		#endregion

		#region operations

		/// <summary>
		/// Validates if object is a <see cref="LongValue"/> object and is similar with this object.
		/// </summary>
		/// <param name="obj">The object to test.</param>
		/// <returns><c>true</c> if similar object, otherwise <c>false</c>.</returns>
		public override bool Equals(object obj)
		{
			if (obj != null && obj.GetType() == this.GetType())
			{
				if (this.Null == ((LongValue)obj).Null) 
				{
					// Nulls are equal whatever number they hold.
					if (this.Null) return true;
					return this.Value == ((LongValue)obj).Value;
				}
			}
			return false;
		}

		public static LongValue NullValue
		{
			get
			{
				return new LongValue(0,true);
			}
		}
		/// <summary>
		/// Returns the hash code.
		/// </summary>
		/// <returns>Hash code to identify this object.</returns>
		public override int GetHashCode()
		{
			return m_Null ? 0 : m_Member.GetHashCode();
		}

		#endregion

	}

	/// <summary>
	/// Stores an 8-byte floating-point value which may be null.
	/// </summary>
	public struct DoubleValue
	{
		#region private

		/// <summary>
		/// default(DoubleValue) is 0.0 and not null.
		/// </summary>
		private double m_Member;
		private bool m_Null;

		#endregion

		/// <summary>
		/// The default value for initialization or if value is not present.
		/// </summary>
		/// <value>
		/// Type: <see cref="double"/><br></br>
		/// Default: 0
		/// </value>
		internal static double DefaultValue 
		{
			get
			{
				return 0.0;
			}
		}

		#region construction

		/// <summary>
		/// Initializes a new instance of class <i>DoubleValue</i> to a specified value together
		/// with a <see cref="Null"/> property value.
		/// </summary>
		/// <param name="Value">The value for initialization.</param>
		/// <param name="Null">The <see cref="Null"/> property value to set.</param>
		public DoubleValue(double Value, bool Null)
		{
			m_Member = Value;
			m_Null = Null;
		}

		/// <summary>
		/// Sets the <see cref="Null"/> property to <c>true</c>.
		/// </summary>
		public void SetNull()
		{
			m_Null = true;
		}

		#endregion

		#region properties

		/// <summary>
		/// Determines if this struct contains a <b>null</b> value.
		/// </summary>
		/// <value>
		/// Type: <see cref="bool"/><br></br>
		/// Default: <c>false</c>
		/// </value>
		public bool Null
		{
			get
			{
				return m_Null;
			}
			set
			{
				m_Null = value;
			}
		}

		/// <summary>
		/// The value in this struct which may be <b>null</b>.
		/// </summary>
		/// <value>
		/// Type: <see cref="double"/><br></br>
		/// </value>
		public double Value
		{
			get 
			{
				return m_Member; 
			}
			set 
			{
				m_Member = value; 
				m_Null = false; 
			}
		}

		#endregion

		#region operations

		/// <summary>
		/// Validates if object is a <see cref="DoubleValue"/> object and is similar with this object.
		/// </summary>
		/// <param name="obj">The object to test.</param>
		/// <returns><c>true</c> if similar object, otherwise <c>false</c>.</returns>
		public override bool Equals(object obj)
		{
			if (obj != null && obj.GetType() == this.GetType())
			{
				if (this.Null == ((DoubleValue)obj).Null) 
				{
					if (this.Null) return true;
					// This is plain double comparison, so a NaN value is never equal to itself,
					// while two nulls are always equal.
					return this.Value == ((DoubleValue)obj).Value;
				}
			}
			return false;
		}

		public static DoubleValue NullValue
		{
			get
			{
				return new DoubleValue(0,true);
			}
		}
		/// <summary>
		/// Returns the hash code.
		/// </summary>
		/// <returns>Hash code to identify this object.</returns>
		public override int GetHashCode()
		{
			return m_Null ? 0 : m_Member.GetHashCode();
		}

		#endregion
	}

	/// <summary>
	/// Stores an 4-byte floating-point value which may be null.
	/// </summary>
	public struct FloatValue
	{
		#region private

		/// <summary>
		/// default(FloatValue) is 0 and not null.
		/// </summary>
		private float m_Member;
		private bool m_Null;

		#endregion

		/// <summary>
		/// The default value for initialization or if value is not present.
		/// </summary>
		/// <value>
		/// Type: <see cref="float"/><br></br>
		/// Default: 0
		/// </value>
		internal static float DefaultValue 
		{
			get
			{
				return 0.0F;
			}
		}

		#region construction

		/// <summary>
		/// Initializes a new instance of class <i>FloatValue</i> to a specified value together
		/// with a <see cref="Null"/> property value.
		/// </summary>
		/// <param name="Value">The value for initialization.</param>
		/// <param name="Null">The <see cref="Null"/> property value to set.</param>
		public FloatValue(float Value, bool Null)
		{
			m_Member = Value;
			m_Null = Null;
		}

		/// <summary>
		/// Sets the <see cref="Null"/> property to <c>true</c>.
		/// </summary>
		public void SetNull()
		{
			m_Null = true;
		}

		#endregion

		#region properties

		/// <summary>
		/// Determines if this struct contains a <b>null</b> value.
		/// </summary>
		/// <value>
		/// Type: <see cref="bool"/><br></br>
		/// Default: <c>false</c>
		/// </value>
		public bool Null
		{
			get
			{
				return m_Null;
			}
			set
			{
				m_Null = value;
			}
		}

		/// <summary>
		/// The value in this struct which may be <b>null</b>.
		/// </summary>
		/// <value>
		/// Type: <see cref="float"/><br></br>
		/// </value>
		public float Value
		{
			get 
			{
				return m_Member; 
			}
			set 
			{
				m_Member = value; 
				m_Null = false; 
			}
		}

		#endregion

		#region operations

		/// <summary>
		/// Validates if object is a <see cref="FloatValue"/> object and is similar with this object.
		/// </summary>
		/// <param name="obj">The object to test.</param>
		/// <returns><c>true</c> if similar object, otherwise <c>false</c>.</returns>
		public override bool Equals(object obj)
		{
			if (obj != null && obj.GetType() == this.GetType())
			{
				if (this.Null == ((FloatValue)obj).Null) 
				{
					if (this.Null) return true;
					// This is plain float comparison, so NaN is never equal to itself here.
					return this.Value == ((FloatValue)obj).Value;
				}
			}
			return false;
		}
		public static FloatValue NullValue
		{
			get
			{
				return new FloatValue(0,true);
			}
		}
		/// <summary>
		/// Returns the hash code.
		/// </summary>
		/// <returns>Hash code to identify this object.</returns>
		public override int GetHashCode()
		{
			return m_Null ? 0 : m_Member.GetHashCode();
		}

		#endregion

	}

	/// <summary>
	/// Stores an 8-byte time and date value which may be null.
	/// </summary>
	public struct DateTimeValue
	{
		#region private

		/// <summary>
		/// default(DateTimeValue) holds DateTime.MinValue and is not null, unlike DefaultValue,
		/// which is the current time.
		/// </summary>
		private System.DateTime m_Member;
		private bool m_Null;

		#endregion

		/// <summary>
		/// The default value for initialization or if value is not present.
		/// </summary>
		/// <value>
		/// Type: <see cref="System.DateTime"/><br></br>
		/// Default: the current date and time
		/// </value>
		internal static System.DateTime DefaultValue 
		{
			get
			{
                // The value is read from the clock on every call, so two reads are rarely equal.
                return DateTime.Now;
			}
		}

		#region construction

		/// <summary>
		/// Initializes a new instance of class <i>DateTimeValue</i> to a specified value together
		/// with a <see cref="Null"/> property value.
		/// </summary>
		/// <param name="Value">The value for initialization.</param>
		/// <param name="Null">The <see cref="Null"/> property value to set.</param>
		public DateTimeValue(System.DateTime Value, bool Null)
		{
			m_Member = Value;
			m_Null = Null;
		}

		/// <summary>
		/// Sets the <see cref="Null"/> property to <c>true</c>.
		/// </summary>
		public void SetNull()
		{
			m_Null = true;
		}

		#endregion

		#region properties

		/// <summary>
		/// Determines if this struct contains a <b>null</b> value.
		/// </summary>
		/// <value>
		/// Type: <see cref="bool"/><br></br>
		/// Default: <c>false</c>
		/// </value>
		public bool Null
		{
			get
			{
				return m_Null;
			}
			set
			{
				m_Null = value;
			}
		}

		/// <summary>
		/// The value in this struct which may be <b>null</b>.
		/// </summary>
		/// <value>
		/// Type: <see cref="System.DateTime"/><br></br>
		/// </value>
		public System.DateTime Value
		{
			get 
			{
				return m_Member; 
			}
			set 
			{
				m_Member = value; 
				m_Null = false; 
			}
		}

		#endregion

		#region operations

		/// <summary>
		/// Validates if object is a <see cref="DateTimeValue"/> object and is similar with this object.
		/// </summary>
		/// <param name="obj">The object to test.</param>
		/// <returns><c>true</c> if similar object, otherwise <c>false</c>.</returns>
		public override bool Equals(object obj)
		{
			if (obj != null && obj.GetType() == this.GetType())
			{
				if (this.Null == ((DateTimeValue)obj).Null) 
				{
					if (this.Null) return true;
					// The comparison is by ticks, so the same moment with a different Kind is
					// still equal.
					return this.Value == ((DateTimeValue)obj).Value;
				}
			}
			return false;
		}

		public static DateTimeValue NullValue
		{
			get
			{
				// The null value holds the current time, which the hash and Equals both ignore
				// for null values.
				return new DateTimeValue(DateTime.Now,true);
			}
		}
		/// <summary>
		/// Returns the hash code.
		/// </summary>
		/// <returns>Hash code to identify this object.</returns>
		public override int GetHashCode()
		{
			return m_Null ? 0 : m_Member.GetHashCode();
		}

		#endregion

	}


}
