/*
 * Plain data holder for one step: byte ID, delay, flags, type and value.
 */
using System;

namespace DALISQLHelper
{
    public class DALIStep
    {
        public byte StepID;
        public Int32 Delay;
        public byte Flags;
        public byte Type;
        public byte Value; 
    }
}
