namespace CANLib
{
    public enum ECHIPSTATE
    {
      ACTIVE    = 0x00,
      WARNING   = 0x01,
      PASSIVE   = 0x02,
      BUSOFF    = 0x03,
      ERROR     = 0x04,          // a BERR has occured
      /// <summary>
      /// Lies well above the bus states, so it stays apart from the range 0 to 4.
      /// </summary>
      OTHER_ERROR = 0x0100           // some other error from the driver
    }
}
