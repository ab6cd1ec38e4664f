/*
 * Holds a short action sequence of three action bytes separated by two delay bytes, with copy,
 * bulk set and get, and text forms. FoundSeq is a read-only result that pairs a short address and
 * a sequence ID with a found flag.
 */
using System;
using System.Xml;
using System.Xml.Serialization;

namespace RenleLio
{
    public class CyvetiaUserSequence : ICloneable
    {
        // default to extinguish- recall max timed

        [XmlAttribute("DALIAction01")]
        public byte m_Action01;


        [XmlAttribute("Delay01")]
        public byte m_Delay01;

        [XmlAttribute("DALIAction02")]
        public byte m_Action02;

        [XmlAttribute("Delay02")]
        public byte m_Delay02;

        [XmlAttribute("DALIAction04")]
        public byte m_Action03;

        /// <summary>
        /// constructor
        /// </summary>
        public CyvetiaUserSequence()
        {
            // Defaults are 5, 1, 6, 1 and 0; CyvetiaSwitchProfile overwrites all five with 255 for
            // its own sequence.
            m_Action01 = 5;
            m_Delay01 = 1;
            m_Action02 = 6;
            m_Delay02 = 1;
            m_Action03 = 0;
        }

        public CyvetiaUserSequence(CyvetiaUserSequence other)
        {
            this.m_Action01 = other.m_Action01;
            this.m_Delay01 = other.m_Delay01;
            this.m_Action02 = other.m_Action02;
            this.m_Delay02 = other.m_Delay02;
            this.m_Action03 = other.m_Action03;
        }


        /// <summary>
        /// SetSeqence and GetSeqence use the same interleaved action, delay order, so one exactly
        /// undoes the other.
        /// </summary>
        public void SetSeqence(byte Action1, byte Delay1, byte Action2, byte Delay2, byte Action3)
        {
            m_Action01 = Action1;
            m_Delay01 = Delay1;
            m_Action02 = Action2;
            m_Delay02 = Delay2;
            m_Action03 = Action3;

        }

        public void GetSeqence(out byte Action1, out byte Delay1, out byte Action2, out byte Delay2, out byte Action3)
        {
            Action1 = m_Action01;
            Delay1 = m_Delay01;
            Action2 = m_Action02;
            Delay2 = m_Delay02;
            Action3 = m_Action03;
        }


        public override string ToString()
        {
            // Builds comma-separated label and value pairs; the defaults give
            // "Sequence,Action01:,5, Delay01:,1, Action02:,6, Delay:,1, Action03:,0".
            string ret = "Sequence," +
            "Action01:," + m_Action01 +
            ", Delay01:," + m_Delay01 +
            ", Action02:," + m_Action02 +
            ", Delay:," + m_Delay02 +
            ", Action03:," + m_Action03;
            return ret;
        }

        #region ICloneable Members

        public object Clone()
        {
            return new CyvetiaUserSequence(this);
        }

        #endregion
    }

    /// <summary>
    /// Cannot be changed after construction: the parameterless constructor reports not found and
    /// leaves ShortAddress and SeqID at 0, while the two-byte constructor is the only way to get
    /// IsFound true.
    /// </summary>
    public class FoundSeq
    {
        bool _Found = false ;
        byte _shortAddress;
        byte _SeqID;

        public bool IsFound
        {
            get { return _Found; }
        }

        public byte ShortAddress
        {
            get { return _shortAddress; }

        }

        public byte SeqID
        {
            get { return _SeqID; }
        }



        public FoundSeq()
        {
            _Found = false;
        }

        public FoundSeq(byte shortAddress, byte seqID)
        {
            _Found = true;
            _shortAddress = shortAddress;
            _SeqID = seqID;
        }


    }

}
