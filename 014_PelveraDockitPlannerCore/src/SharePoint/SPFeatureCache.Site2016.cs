/*
 * Lazily builds and caches a lookup from feature GUIDs to feature names, exposed through
 * SiteFeatureCollection2016 on each SPFeatureCache instance. When a get finds the backing field
 * null or empty, the getter first fills a dictionary with 92 id and name pairs and sets it aside.
 * It then fills a second dictionary of 153 pairs, which mixes ids 93 to 157 among most of the
 * first 92, and passes both to AddMissingEntries before returning the second. Every key comes from
 * parsing a SPFeatureStrings id string into a Guid, and every value comes from a SPFeatureStrings
 * name call. Later gets return the same cached instance until the field is null or empty again.
 */
using Microsoft.SharePoint.Client;
using System;
using System.Collections.Generic;
using System.Linq;
using Core.SharePoint;

namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    public partial class SPFeatureCache
    {
        /// <summary>
        /// Hands out the cached dictionary itself, so every caller shares one instance. An entry
        /// added or removed by a caller is seen by every later reader. A caller that empties it
        /// makes the next get rebuild both tables from scratch. Keys are Guid values, so a lookup
        /// matches by value and ignores how the id string was written. For example, upper-case and
        /// lower-case spellings of the same GUID find the same entry.
        /// </summary>
        public Dictionary<Guid, string> SiteFeatureCollection2016
        {
            // There is no lock around the check and the build. Two threads that reach a cold cache
            // together can each build the tables and assign the field, and the last assignment
            // wins. A thread that reads the field mid-build can also see a partly filled table,
            // because the field is assigned before it is filled.
            get
            {
                // A rebuild is triggered by null and by zero entries alike. A dictionary with even
                // one entry is returned untouched, with no check that it is complete. Example: if
                // a build throws after 10 Adds, the field holds those 10 pairs, and every later
                // get returns them as the finished cache. Count() here is the LINQ extension,
                // which relies on System.Linq being imported.
                if (_SiteFeatureCollection2016 == null || _SiteFeatureCollection2016.Count() == 0)
                {
                    // The field is pointed at the new dictionary before any entry is added. Every
                    // Add in the first pass therefore writes straight into the shared cache rather
                    // than into a local that is published at the end.
                    _SiteFeatureCollection2016 = new Dictionary<Guid, string>();

                    // Each key is built by parsing the string from FeatureIdN with the Guid
                    // constructor. A null string throws ArgumentNullException, and a string that
                    // is not a GUID throws FormatException. Dictionary.Add throws
                    // ArgumentException if two id methods yield the same GUID value, even if they
                    // are spelled differently. Any of these throws ends the getter, leaving the
                    // entries added so far in the field. Null names are stored as they are, since
                    // Dictionary allows null values.
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId1()), SPFeatureStrings.FeatureName1());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId2()), SPFeatureStrings.FeatureName2());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId3()), SPFeatureStrings.FeatureName3());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId4()), SPFeatureStrings.FeatureName4());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId5()), SPFeatureStrings.FeatureName5());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId6()), SPFeatureStrings.FeatureName6());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId7()), SPFeatureStrings.FeatureName7());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId8()), SPFeatureStrings.FeatureName8());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId9()), SPFeatureStrings.FeatureName9());
                    // In this first table each FeatureIdN is paired with FeatureNameN of the same
                    // number, running from 1 to 92 in order. That numbering is what the second
                    // table is compared against further down.
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId10()), SPFeatureStrings.FeatureName10());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId11()), SPFeatureStrings.FeatureName11());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId12()), SPFeatureStrings.FeatureName12());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId13()), SPFeatureStrings.FeatureName13());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId14()), SPFeatureStrings.FeatureName14());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId15()), SPFeatureStrings.FeatureName15());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId16()), SPFeatureStrings.FeatureName16());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId17()), SPFeatureStrings.FeatureName17());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId18()), SPFeatureStrings.FeatureName18());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId19()), SPFeatureStrings.FeatureName19());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId20()), SPFeatureStrings.FeatureName20());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId21()), SPFeatureStrings.FeatureName21());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId22()), SPFeatureStrings.FeatureName22());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId23()), SPFeatureStrings.FeatureName23());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId24()), SPFeatureStrings.FeatureName24());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId25()), SPFeatureStrings.FeatureName25());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId26()), SPFeatureStrings.FeatureName26());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId27()), SPFeatureStrings.FeatureName27());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId28()), SPFeatureStrings.FeatureName28());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId29()), SPFeatureStrings.FeatureName29());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId30()), SPFeatureStrings.FeatureName30());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId31()), SPFeatureStrings.FeatureName31());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId32()), SPFeatureStrings.FeatureName32());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId33()), SPFeatureStrings.FeatureName33());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId34()), SPFeatureStrings.FeatureName34());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId35()), SPFeatureStrings.FeatureName35());
                    // FeatureId36 appears only in this first table. The rebuilt table below goes
                    // straight from FeatureId35 to FeatureId37, so this pair exists only in the
                    // dictionary handed to AddMissingEntries as its second argument.
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId36()), SPFeatureStrings.FeatureName36());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId37()), SPFeatureStrings.FeatureName37());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId38()), SPFeatureStrings.FeatureName38());
                    // Here FeatureId39 is paired with FeatureName39. In the second table the same
                    // key is paired with FeatureName158, so the two dictionaries passed to
                    // AddMissingEntries hold values from different name calls for this one key.
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId39()), SPFeatureStrings.FeatureName39());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId40()), SPFeatureStrings.FeatureName40());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId41()), SPFeatureStrings.FeatureName41());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId42()), SPFeatureStrings.FeatureName42());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId43()), SPFeatureStrings.FeatureName43());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId44()), SPFeatureStrings.FeatureName44());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId45()), SPFeatureStrings.FeatureName45());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId46()), SPFeatureStrings.FeatureName46());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId47()), SPFeatureStrings.FeatureName47());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId48()), SPFeatureStrings.FeatureName48());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId49()), SPFeatureStrings.FeatureName49());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId50()), SPFeatureStrings.FeatureName50());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId51()), SPFeatureStrings.FeatureName51());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId52()), SPFeatureStrings.FeatureName52());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId53()), SPFeatureStrings.FeatureName53());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId54()), SPFeatureStrings.FeatureName54());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId55()), SPFeatureStrings.FeatureName55());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId56()), SPFeatureStrings.FeatureName56());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId57()), SPFeatureStrings.FeatureName57());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId58()), SPFeatureStrings.FeatureName58());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId59()), SPFeatureStrings.FeatureName59());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId60()), SPFeatureStrings.FeatureName60());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId61()), SPFeatureStrings.FeatureName61());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId62()), SPFeatureStrings.FeatureName62());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId63()), SPFeatureStrings.FeatureName63());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId64()), SPFeatureStrings.FeatureName64());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId65()), SPFeatureStrings.FeatureName65());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId66()), SPFeatureStrings.FeatureName66());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId67()), SPFeatureStrings.FeatureName67());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId68()), SPFeatureStrings.FeatureName68());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId69()), SPFeatureStrings.FeatureName69());
                    // FeatureId70 is present only in this first table. The second table moves from
                    // FeatureId69 to FeatureId141 and then to FeatureId71.
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId70()), SPFeatureStrings.FeatureName70());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId71()), SPFeatureStrings.FeatureName71());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId72()), SPFeatureStrings.FeatureName72());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId73()), SPFeatureStrings.FeatureName73());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId74()), SPFeatureStrings.FeatureName74());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId75()), SPFeatureStrings.FeatureName75());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId76()), SPFeatureStrings.FeatureName76());
                    // Here FeatureId77 is paired with FeatureName77. The second table pairs the
                    // same key with FeatureName159, the second key whose name source differs
                    // between the two tables.
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId77()), SPFeatureStrings.FeatureName77());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId78()), SPFeatureStrings.FeatureName78());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId79()), SPFeatureStrings.FeatureName79());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId80()), SPFeatureStrings.FeatureName80());
                    // FeatureId81 and FeatureId82, on this line and the next, exist only in this
                    // first table. The second table skips from FeatureId80 through FeatureId147 to
                    // FeatureId149, and then to FeatureId83.
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId81()), SPFeatureStrings.FeatureName81());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId82()), SPFeatureStrings.FeatureName82());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId83()), SPFeatureStrings.FeatureName83());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId84()), SPFeatureStrings.FeatureName84());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId85()), SPFeatureStrings.FeatureName85());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId86()), SPFeatureStrings.FeatureName86());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId87()), SPFeatureStrings.FeatureName87());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId88()), SPFeatureStrings.FeatureName88());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId89()), SPFeatureStrings.FeatureName89());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId90()), SPFeatureStrings.FeatureName90());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId91()), SPFeatureStrings.FeatureName91());
                    // FeatureId92 ends both tables. With this Add the first table is complete at
                    // 92 entries, one for each id number from 1 to 92.
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId92()), SPFeatureStrings.FeatureName92());
                    // Keeps a reference to the finished first table, because the next line
                    // repoints the backing field. After that, this local is the only way the
                    // remainder of the getter can reach those 92 pairs, and it is the second
                    // argument passed to AddMissingEntries.
                    Dictionary<Guid, string> earlierEntries = _SiteFeatureCollection2016;
                    // The field now points at a new, empty dictionary, and the 92-pair table stays
                    // reachable here only through earlierEntries. A throw during the second pass
                    // leaves the field holding a partial second table. The first table then
                    // becomes unreachable, and the later non-empty check returns that partial
                    // table on every following get.
                    _SiteFeatureCollection2016 = new Dictionary<Guid, string>();
                    // The second table rebuilds the list from the start, with the same Guid
                    // parsing and the same Add rules. A duplicate GUID anywhere in these 153 Adds
                    // throws ArgumentException. The first table's entries cannot collide with
                    // these, because they live in a different dictionary.
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId1()), SPFeatureStrings.FeatureName1());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId2()), SPFeatureStrings.FeatureName2());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId3()), SPFeatureStrings.FeatureName3());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId4()), SPFeatureStrings.FeatureName4());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId5()), SPFeatureStrings.FeatureName5());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId6()), SPFeatureStrings.FeatureName6());
                    // FeatureId93 is the first id not present in the first table, and it is
                    // inserted right after FeatureId6. From here on, ids 93 to 157 are interleaved
                    // among the first table's ids, which keep their relative order. Dictionary
                    // does not document its enumeration order, so callers should look entries up
                    // by key rather than rely on this position.
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId93()), SPFeatureStrings.FeatureName93());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId7()), SPFeatureStrings.FeatureName7());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId8()), SPFeatureStrings.FeatureName8());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId9()), SPFeatureStrings.FeatureName9());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId10()), SPFeatureStrings.FeatureName10());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId94()), SPFeatureStrings.FeatureName94());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId95()), SPFeatureStrings.FeatureName95());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId11()), SPFeatureStrings.FeatureName11());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId96()), SPFeatureStrings.FeatureName96());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId12()), SPFeatureStrings.FeatureName12());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId13()), SPFeatureStrings.FeatureName13());
                    // Ids 97 and 98 sit on either side of FeatureId14. This shows the pattern that
                    // runs through the whole table: one or more new ids, then one or more of the
                    // original ids, still in ascending order among themselves.
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId97()), SPFeatureStrings.FeatureName97());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId14()), SPFeatureStrings.FeatureName14());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId98()), SPFeatureStrings.FeatureName98());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId15()), SPFeatureStrings.FeatureName15());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId16()), SPFeatureStrings.FeatureName16());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId99()), SPFeatureStrings.FeatureName99());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId17()), SPFeatureStrings.FeatureName17());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId100()), SPFeatureStrings.FeatureName100());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId101()), SPFeatureStrings.FeatureName101());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId102()), SPFeatureStrings.FeatureName102());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId103()), SPFeatureStrings.FeatureName103());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId104()), SPFeatureStrings.FeatureName104());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId18()), SPFeatureStrings.FeatureName18());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId19()), SPFeatureStrings.FeatureName19());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId105()), SPFeatureStrings.FeatureName105());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId106()), SPFeatureStrings.FeatureName106());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId107()), SPFeatureStrings.FeatureName107());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId20()), SPFeatureStrings.FeatureName20());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId21()), SPFeatureStrings.FeatureName21());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId108()), SPFeatureStrings.FeatureName108());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId22()), SPFeatureStrings.FeatureName22());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId23()), SPFeatureStrings.FeatureName23());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId24()), SPFeatureStrings.FeatureName24());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId25()), SPFeatureStrings.FeatureName25());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId26()), SPFeatureStrings.FeatureName26());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId109()), SPFeatureStrings.FeatureName109());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId110()), SPFeatureStrings.FeatureName110());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId27()), SPFeatureStrings.FeatureName27());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId111()), SPFeatureStrings.FeatureName111());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId28()), SPFeatureStrings.FeatureName28());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId112()), SPFeatureStrings.FeatureName112());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId29()), SPFeatureStrings.FeatureName29());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId30()), SPFeatureStrings.FeatureName30());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId31()), SPFeatureStrings.FeatureName31());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId113()), SPFeatureStrings.FeatureName113());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId114()), SPFeatureStrings.FeatureName114());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId115()), SPFeatureStrings.FeatureName115());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId32()), SPFeatureStrings.FeatureName32());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId116()), SPFeatureStrings.FeatureName116());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId117()), SPFeatureStrings.FeatureName117());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId33()), SPFeatureStrings.FeatureName33());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId118()), SPFeatureStrings.FeatureName118());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId34()), SPFeatureStrings.FeatureName34());
                    // FeatureId36 would fall between this line and the next, but the second table
                    // leaves it out. Whatever the returned dictionary ends up holding for that key
                    // depends on the AddMissingEntries call at the end.
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId35()), SPFeatureStrings.FeatureName35());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId37()), SPFeatureStrings.FeatureName37());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId119()), SPFeatureStrings.FeatureName119());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId38()), SPFeatureStrings.FeatureName38());
                    // FeatureId39 is paired here with FeatureName158 rather than FeatureName39.
                    // Under this key, the rebuilt table stores the value from FeatureName158
                    // before AddMissingEntries runs.
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId39()), SPFeatureStrings.FeatureName158());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId120()), SPFeatureStrings.FeatureName120());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId40()), SPFeatureStrings.FeatureName40());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId121()), SPFeatureStrings.FeatureName121());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId41()), SPFeatureStrings.FeatureName41());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId122()), SPFeatureStrings.FeatureName122());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId42()), SPFeatureStrings.FeatureName42());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId43()), SPFeatureStrings.FeatureName43());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId44()), SPFeatureStrings.FeatureName44());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId123()), SPFeatureStrings.FeatureName123());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId45()), SPFeatureStrings.FeatureName45());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId124()), SPFeatureStrings.FeatureName124());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId125()), SPFeatureStrings.FeatureName125());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId46()), SPFeatureStrings.FeatureName46());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId47()), SPFeatureStrings.FeatureName47());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId48()), SPFeatureStrings.FeatureName48());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId49()), SPFeatureStrings.FeatureName49());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId50()), SPFeatureStrings.FeatureName50());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId51()), SPFeatureStrings.FeatureName51());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId52()), SPFeatureStrings.FeatureName52());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId126()), SPFeatureStrings.FeatureName126());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId127()), SPFeatureStrings.FeatureName127());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId128()), SPFeatureStrings.FeatureName128());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId53()), SPFeatureStrings.FeatureName53());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId54()), SPFeatureStrings.FeatureName54());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId129()), SPFeatureStrings.FeatureName129());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId55()), SPFeatureStrings.FeatureName55());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId130()), SPFeatureStrings.FeatureName130());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId56()), SPFeatureStrings.FeatureName56());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId131()), SPFeatureStrings.FeatureName131());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId57()), SPFeatureStrings.FeatureName57());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId132()), SPFeatureStrings.FeatureName132());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId58()), SPFeatureStrings.FeatureName58());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId59()), SPFeatureStrings.FeatureName59());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId60()), SPFeatureStrings.FeatureName60());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId133()), SPFeatureStrings.FeatureName133());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId61()), SPFeatureStrings.FeatureName61());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId134()), SPFeatureStrings.FeatureName134());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId62()), SPFeatureStrings.FeatureName62());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId63()), SPFeatureStrings.FeatureName63());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId135()), SPFeatureStrings.FeatureName135());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId136()), SPFeatureStrings.FeatureName136());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId64()), SPFeatureStrings.FeatureName64());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId65()), SPFeatureStrings.FeatureName65());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId137()), SPFeatureStrings.FeatureName137());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId138()), SPFeatureStrings.FeatureName138());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId66()), SPFeatureStrings.FeatureName66());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId139()), SPFeatureStrings.FeatureName139());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId67()), SPFeatureStrings.FeatureName67());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId68()), SPFeatureStrings.FeatureName68());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId140()), SPFeatureStrings.FeatureName140());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId69()), SPFeatureStrings.FeatureName69());
                    // FeatureId141 is followed directly by FeatureId71, so FeatureId70 has no
                    // entry in this table before the final AddMissingEntries call.
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId141()), SPFeatureStrings.FeatureName141());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId71()), SPFeatureStrings.FeatureName71());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId72()), SPFeatureStrings.FeatureName72());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId73()), SPFeatureStrings.FeatureName73());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId74()), SPFeatureStrings.FeatureName74());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId75()), SPFeatureStrings.FeatureName75());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId76()), SPFeatureStrings.FeatureName76());
                    // FeatureId77 is paired here with FeatureName159 rather than FeatureName77.
                    // This is the second key whose name source differs from the first table.
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId77()), SPFeatureStrings.FeatureName159());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId142()), SPFeatureStrings.FeatureName142());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId143()), SPFeatureStrings.FeatureName143());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId78()), SPFeatureStrings.FeatureName78());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId144()), SPFeatureStrings.FeatureName144());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId79()), SPFeatureStrings.FeatureName79());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId145()), SPFeatureStrings.FeatureName145());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId146()), SPFeatureStrings.FeatureName146());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId80()), SPFeatureStrings.FeatureName80());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId147()), SPFeatureStrings.FeatureName147());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId148()), SPFeatureStrings.FeatureName148());
                    // FeatureId149 is followed directly by FeatureId83, so neither FeatureId81 nor
                    // FeatureId82 gets an entry in this table before AddMissingEntries.
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId149()), SPFeatureStrings.FeatureName149());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId83()), SPFeatureStrings.FeatureName83());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId84()), SPFeatureStrings.FeatureName84());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId150()), SPFeatureStrings.FeatureName150());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId151()), SPFeatureStrings.FeatureName151());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId85()), SPFeatureStrings.FeatureName85());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId86()), SPFeatureStrings.FeatureName86());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId152()), SPFeatureStrings.FeatureName152());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId87()), SPFeatureStrings.FeatureName87());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId88()), SPFeatureStrings.FeatureName88());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId89()), SPFeatureStrings.FeatureName89());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId90()), SPFeatureStrings.FeatureName90());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId91()), SPFeatureStrings.FeatureName91());
                    // Ids 153 to 157 form the only run of five new ids in a row. They are placed
                    // between FeatureId91 and FeatureId92.
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId153()), SPFeatureStrings.FeatureName153());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId154()), SPFeatureStrings.FeatureName154());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId155()), SPFeatureStrings.FeatureName155());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId156()), SPFeatureStrings.FeatureName156());
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId157()), SPFeatureStrings.FeatureName157());
                    // This is the last Add of the second table, which now holds 153 pairs. That is
                    // 88 of the first table's 92 ids (all except 36, 70, 81 and 82) plus 65 ids
                    // numbered 93 to 157.
                    _SiteFeatureCollection2016.Add(new Guid(SPFeatureStrings.FeatureId92()), SPFeatureStrings.FeatureName92());
                    // Receives the rebuilt 153-pair table first and the earlier 92-pair table
                    // second. Only four ids are keyed in earlierEntries alone: 36, 70, 81 and 82.
                    // Ids 39 and 77 sit in both tables but take their names from different calls.
                    // What the returned dictionary holds for these keys is decided by
                    // AddMissingEntries, since the getter does nothing further with
                    // earlierEntries.
                    AddMissingEntries(_SiteFeatureCollection2016, earlierEntries);
                }
                // Returns the field reference itself, not a copy. On a warm cache this is the only
                // line that runs after the check, so no SPFeatureStrings call or Guid parse
                // happens again until the field is null or empty.
                return _SiteFeatureCollection2016;
            }
            // Because the setter is private, only code inside SPFeatureCache, in this file or
            // another part of the partial class, can replace the cache. Assigning null or an empty
            // dictionary makes the next get rebuild both tables. A non-empty dictionary is kept as
            // it is and returned on every following get.
            private set
            {
                // Stores the given instance directly, with no copy and no check of its contents.
                // The getter's rebuild rule then decides whether this value is kept or replaced.
                _SiteFeatureCollection2016 = value;
            }
        }
    }
}
