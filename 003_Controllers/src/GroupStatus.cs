namespace Controllers
{
    class GroupStatus
    {
        public void GroupIndex(string sCode, out int nGroupIndex, out int nBank)
        {
            nBank = 0;
            nGroupIndex = 0;
            //split the group to the bank number and the group index (0 to 15)
            int n = int.Parse(sCode.Substring(2));
            if (sCode.Substring(0, 2) == "GB")
            {
                n += 64;
            }
            // "GB" codes sit 64 above "GA". For example, GB05 gives n=69, then bank 5 and index 4.
            // Banks hold 16 groups each.
            nBank = (n - 1) / 16;
            nGroupIndex = n - (nBank * 16);
            nGroupIndex = nGroupIndex - 1;
            nBank = nBank + 1;

        }
    }
}
