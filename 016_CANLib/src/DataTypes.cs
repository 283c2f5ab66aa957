/*
 * Four numeric value kinds; each DataType_ name is an alias sharing the same value.
 */
namespace CANLib
{
    public enum DataTypes
    {
      SignedType = 0, UnSignedType = 1, FloatType = 2, DoubleType = 3,
      DataType_Signed = SignedType, DataType_Unsigned = UnSignedType, DataType_Float = FloatType, DataType_Double = DoubleType
    }
}
