/*
 * Holds one set of nine settings: four ratio targets, a step, a tolerance, an action time and two
 * twilight thresholds. The public fields are written to and read from XML as attributes. Callers
 * can fill the fields all at once with Prime, read them back with Extract, or copy the whole set
 * with the copy constructor or Clone.
 */
using System;
using DrameDex;

namespace RenleLio
{
    public class CyvetiaPE : ICloneable 
    {
		/// <summary>
		/// XmlSerializer matches on the attribute string, not the field name, so renaming a field
		/// keeps stored XML readable but changing the string does not.
		/// </summary>
		[System.Xml.Serialization.XmlAttribute("RatioTarget1")]
		public Byte m_RatioTarget1;
		[System.Xml.Serialization.XmlAttribute("RatioTarget2")]
		public Byte m_RatioTarget2;
		[System.Xml.Serialization.XmlAttribute("RatioTarget3")]
		public Byte m_RatioTarget3;
		[System.Xml.Serialization.XmlAttribute("RatioTarget4")]
		public Byte m_RatioTarget4;
		[System.Xml.Serialization.XmlAttribute("PEStep")]
		public Byte m_PE_Step;
		[System.Xml.Serialization.XmlAttribute("Tolerance")]
		public Byte m_PE_Tolerance = 1;
		[System.Xml.Serialization.XmlAttribute("ActionTime")]
		public Byte m_PE_ActionTime = 30;
		/// <summary>
		/// The twilight values are int rather than byte, so they can exceed 255, as the 300 default
		/// does.
		/// </summary>
		[System.Xml.Serialization.XmlAttribute("TwilightOff")]
		public int m_PE_TwilightOff = 300;
		[System.Xml.Serialization.XmlAttribute("TwilightOn")]
		public int m_PE_TwilightOn = 100;

        /// <summary>
        /// XmlSerializer runs this constructor first, so any attribute missing from the XML keeps
        /// these values, such as a step of 4.
        /// </summary>
        public CyvetiaPE()
        {
			m_RatioTarget1 = 0x00;
			m_RatioTarget2 = 0x00;
			m_RatioTarget3 = 0x00;
			m_RatioTarget4 = 0x00;
			m_PE_Step = 4;
			m_PE_Tolerance = 1;
			m_PE_ActionTime = 30;
			m_PE_TwilightOn = 100;
			m_PE_TwilightOff = 300;
        }

        /// <summary>
        /// Every field is a value type, so the copy shares no state with other; a null other
        /// throws.
        /// </summary>
        public CyvetiaPE(CyvetiaPE other)
        {
			m_RatioTarget1 = other.m_RatioTarget1;
			m_RatioTarget2 = other.m_RatioTarget2;
		    m_RatioTarget3 = other.m_RatioTarget3;
		    m_RatioTarget4 = other.m_RatioTarget4;
			m_PE_Step = other.m_PE_Step;
			m_PE_Tolerance = other.m_PE_Tolerance;
			m_PE_ActionTime = other.m_PE_ActionTime;
			m_PE_TwilightOff = other.m_PE_TwilightOff;
			m_PE_TwilightOn = other.m_PE_TwilightOn;
        }

		/// <summary>
		/// Both Prime and Extract take TwilightOff before TwilightOn, so passing arguments in
		/// on-then-off order silently swaps the thresholds.
		/// </summary>
		public void Prime(byte Target1, byte Target2, byte Target3, byte Target4, byte btStep, byte btTolerance, byte btActionTime, int TwilightOff, int TwilightOn)
        {
			m_RatioTarget1 = Target1;
			m_RatioTarget2 = Target2;
			m_RatioTarget3 = Target3;
			m_RatioTarget4 = Target4;
			m_PE_Step = btStep;
			m_PE_Tolerance = btTolerance;
			m_PE_ActionTime = btActionTime;
			m_PE_TwilightOff = TwilightOff;
			m_PE_TwilightOn = TwilightOn;
        }

		public void Extract(out byte Target1, out byte Target2, out byte Target3, out byte Target4, out byte btStep, out byte btTolerance, out byte btActionTime, out int TwilightOff, out int TwilightOn)
        {
			Target1 = m_RatioTarget1;
			Target2 = m_RatioTarget2;
			Target3 = m_RatioTarget3;
			Target4 = m_RatioTarget4;
			btStep = m_PE_Step;
			btTolerance = m_PE_Tolerance;
			btActionTime = m_PE_ActionTime;
			TwilightOff = m_PE_TwilightOff;
			TwilightOn = m_PE_TwilightOn;
        }

        public object Clone()
        {
            // Returns an object, so callers must cast the result back to CyvetiaPE.
            return new CyvetiaPE(this);
        }
    }

}
