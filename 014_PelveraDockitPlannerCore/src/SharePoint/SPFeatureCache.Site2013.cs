/*
 * Lazily builds and caches a map from GUIDs to text values, parsing each key from a string
 * returned by a call on ku and taking each value from another such call. The public getter is the
 * only place the map is filled. On the first read, or whenever the cached dictionary is null or
 * empty, it first adds one block of pairs. It then sets that dictionary aside, builds a second
 * block into a fresh dictionary and merges the set-aside entries into it through
 * AddMissingEntries. The result is kept in the backing field shared by the partial class, and that
 * same instance is returned on every later read until it is replaced or emptied.
 */
using System;
using System.Collections.Generic;
using System.Security;
using Microsoft.SharePoint.Client;
using Core.SharePoint;

namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    /// <summary>
    /// Contains the SharePoint feature information.
    /// </summary>
    public partial class SPFeatureCache
    {
        #region MY PRIVATE VARIABLES & PROPERTIES

        /// <summary>
        /// Indicates the site features series Gets or Sets the siteFeatureCollection2013 value.
        /// </summary>
        /// <value>
        /// The siteFeatureCollection2013.
        /// </value>
        public Dictionary<Guid, string> SiteFeatureCollection2013
        {
            // The getter hands out the live cached dictionary rather than a copy, so a caller that
            // adds, removes or changes entries alters what every later reader sees. Building
            // happens inside this accessor on demand. The first read therefore pays for parsing
            // every GUID string in both blocks, while later reads only test the cached field.
            get
            {
                // Testing Count as well as null means an emptied cache is treated as unbuilt. If
                // code calls Clear on the returned dictionary, or the private setter stores an
                // empty one, the next read repopulates it from scratch. A cache holding even one
                // entry is returned as is, with no check that it is complete.
                if (_SiteFeatureCollection2013 == null || _SiteFeatureCollection2013.Count == 0)
                {
                    // The field is assigned before any Add runs, so entries go straight into
                    // shared state. If a Guid constructor or Add throws part way through, the
                    // exception leaves the getter and the field keeps the partly filled
                    // dictionary. Because its Count is then above zero, later reads return that
                    // partial dictionary without rebuilding.
                    _SiteFeatureCollection2013 = new Dictionary<Guid, string>();
                    // Each new Guid call parses the string from its ku key call and throws
                    // FormatException if the text is not a valid GUID. Dictionary.Add throws
                    // ArgumentException if two calls in the same block yield the same GUID. So
                    // within each block, every key call must produce a distinct, well-formed GUID
                    // string. This block has 87 Add calls, running from here through the ku.cdn()
                    // pair.
                    _SiteFeatureCollection2013.Add(new Guid(ku.bwz()), ku.bxa());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bxb()), ku.bxc());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bxd()), ku.bxe());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bxf()), ku.bxg());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bxh()), ku.bxi());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bxj()), ku.bxk());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bxl()), ku.bxm());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bxn()), ku.bxo());
                    _SiteFeatureCollection2013.Add(new Guid(ku.dys()), ku.bxp());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bxq()), ku.bxr());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bxs()), ku.bxt());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bxu()), ku.bxv());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bxw()), ku.bxx());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bxy()), ku.bxz());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bya()), ku.byb());
                    _SiteFeatureCollection2013.Add(new Guid(ku.byc()), ku.byd());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bye()), ku.byf());
                    _SiteFeatureCollection2013.Add(new Guid(ku.byg()), ku.byh());
                    _SiteFeatureCollection2013.Add(new Guid(ku.byi()), ku.byj());
                    _SiteFeatureCollection2013.Add(new Guid(ku.byk()), ku.byl());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bym()), ku.byn());
                    // The key call ku.byo() appears only in this block, not in the second one.
                    // This pair therefore reaches the final dictionary only through the merge at
                    // the end of the getter. The same holds for the pairs keyed by ku.bzb(),
                    // ku.cav(), ku.cbl() and ku.cct() further down; every other key call in this
                    // block is repeated in the second block.
                    _SiteFeatureCollection2013.Add(new Guid(ku.byo()), ku.byp());
                    _SiteFeatureCollection2013.Add(new Guid(ku.byq()), ku.byr());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bys()), ku.byt());
                    _SiteFeatureCollection2013.Add(new Guid(ku.dyt()), ku.byu());
                    _SiteFeatureCollection2013.Add(new Guid(ku.byv()), ku.byw());
                    _SiteFeatureCollection2013.Add(new Guid(ku.byx()), ku.byy());
                    _SiteFeatureCollection2013.Add(new Guid(ku.byz()), ku.bza());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bzb()), ku.bzc());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bzd()), ku.bze());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bzf()), ku.bzg());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bzh()), ku.bzi());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bzj()), ku.bzk());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bzl()), ku.bzm());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bzn()), ku.bzo());
                    // Here the key call ku.bzp() is paired with ku.bzq(), but the second block
                    // pairs the same key call with ku.cfj(). The merge only adds keys the second
                    // dictionary lacks, so when ku.bzp() yields the same text both times, the
                    // value from the second block is the one kept. This entry then never appears
                    // in the returned dictionary.
                    _SiteFeatureCollection2013.Add(new Guid(ku.bzp()), ku.bzq());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bzr()), ku.bzs());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bzt()), ku.bzu());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bzv()), ku.bzw());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bzx()), ku.bzy());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bzz()), ku.caa());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cab()), ku.cac());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cad()), ku.cae());
                    _SiteFeatureCollection2013.Add(new Guid(ku.caf()), ku.cag());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cah()), ku.cai());
                    _SiteFeatureCollection2013.Add(new Guid(ku.caj()), ku.cak());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cal()), ku.cam());
                    _SiteFeatureCollection2013.Add(new Guid(ku.can()), ku.cao());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cap()), ku.caq());
                    _SiteFeatureCollection2013.Add(new Guid(ku.car()), ku.cas());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cat()), ku.cau());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cav()), ku.caw());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cax()), ku.cay());
                    _SiteFeatureCollection2013.Add(new Guid(ku.caz()), ku.cba());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cbb()), ku.cbc());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cbd()), ku.cbe());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cbf()), ku.cbg());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cbh()), ku.cbi());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cbj()), ku.cbk());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cbl()), ku.cbm());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cbn()), ku.cbo());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cbp()), ku.cbq());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cbr()), ku.cbs());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cbt()), ku.cbu());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cbv()), ku.cbw());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cbx()), ku.cby());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cbz()), ku.cca());
                    _SiteFeatureCollection2013.Add(new Guid(ku.ccb()), ku.ccc());
                    _SiteFeatureCollection2013.Add(new Guid(ku.ccd()), ku.cce());
                    _SiteFeatureCollection2013.Add(new Guid(ku.ccf()), ku.ccg());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cch()), ku.cci());
                    _SiteFeatureCollection2013.Add(new Guid(ku.ccj()), ku.cck());
                    // As with ku.bzp(), the key call ku.ccl() gets ku.ccm() here but ku.cgy() in
                    // the second block, so the second block's value is the one that survives the
                    // merge for this key.
                    _SiteFeatureCollection2013.Add(new Guid(ku.ccl()), ku.ccm());
                    _SiteFeatureCollection2013.Add(new Guid(ku.ccn()), ku.cco());
                    _SiteFeatureCollection2013.Add(new Guid(ku.ccp()), ku.ccq());
                    _SiteFeatureCollection2013.Add(new Guid(ku.ccr()), ku.ccs());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cct()), ku.ccu());
                    _SiteFeatureCollection2013.Add(new Guid(ku.ccv()), ku.ccw());
                    _SiteFeatureCollection2013.Add(new Guid(ku.ccx()), ku.ccy());
                    _SiteFeatureCollection2013.Add(new Guid(ku.ccz()), ku.cda());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cdb()), ku.cdc());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cdd()), ku.cde());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cdf()), ku.cdg());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cdh()), ku.cdi());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cdj()), ku.cdk());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cdl()), ku.cdm());
                    // After this last Add the field holds the complete first block and nothing
                    // else. That whole dictionary, not a copy, is what the firstBlock variable
                    // captures just below before the field is replaced.
                    _SiteFeatureCollection2013.Add(new Guid(ku.cdn()), ku.cdo());


                    // This block repeats many key and name calls from the block above, mixed with
                    // further entries. It is filled into a fresh dictionary, and entries from the
                    // block above whose keys it does not hold are added after it.
                    Dictionary<Guid, string> firstBlock = _SiteFeatureCollection2013;
                    // Pointing the field at a new dictionary keeps the two blocks in separate
                    // dictionaries until the merge, and firstBlock becomes the only reference to
                    // the first one. If an Add in the block below throws, the field is left
                    // holding the partial second block, and the first block is dropped along with
                    // the local variable. Because a partial block with entries counts as built, it
                    // is not rebuilt on the next read.
                    _SiteFeatureCollection2013 = new Dictionary<Guid, string>();
                    // The second block has 140 Add calls. 82 of its key calls also appear in the
                    // first block, in the same relative order. The other 58 are new pairs
                    // interleaved among them, for example ku.cdp() with ku.cdq() right after the
                    // ku.bxn() pair. Its keys must be distinct among themselves, but may repeat
                    // keys of the first block, since the two blocks fill separate dictionaries.
                    _SiteFeatureCollection2013.Add(new Guid(ku.bwz()), ku.bxa());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bxb()), ku.bxc());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bxd()), ku.bxe());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bxf()), ku.bxg());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bxh()), ku.bxi());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bxj()), ku.bxk());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bxl()), ku.bxm());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bxn()), ku.bxo());
                    // First of the pairs that exist only in this block. New pairs slot in between
                    // the repeated ones, and their position affects nothing but the order in which
                    // a failing Add would be reached.
                    _SiteFeatureCollection2013.Add(new Guid(ku.cdp()), ku.cdq());
                    _SiteFeatureCollection2013.Add(new Guid(ku.dys()), ku.bxp());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bxq()), ku.bxr());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bxs()), ku.bxt());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cdr()), ku.cds());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cdt()), ku.cdu());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bxu()), ku.bxv());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cdv()), ku.cdw());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bxw()), ku.bxx());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cdx()), ku.cdy());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bxy()), ku.bxz());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cdz()), ku.cea());
                    _SiteFeatureCollection2013.Add(new Guid(ku.ceb()), ku.cec());
                    _SiteFeatureCollection2013.Add(new Guid(ku.ced()), ku.cee());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bya()), ku.byb());
                    _SiteFeatureCollection2013.Add(new Guid(ku.byc()), ku.byd());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cef()), ku.ceg());
                    _SiteFeatureCollection2013.Add(new Guid(ku.ceh()), ku.cei());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cej()), ku.cek());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bye()), ku.byf());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cel()), ku.cem());
                    _SiteFeatureCollection2013.Add(new Guid(ku.byg()), ku.byh());
                    _SiteFeatureCollection2013.Add(new Guid(ku.byi()), ku.byj());
                    _SiteFeatureCollection2013.Add(new Guid(ku.byk()), ku.byl());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bym()), ku.byn());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cen()), ku.ceo());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cep()), ku.ceq());
                    _SiteFeatureCollection2013.Add(new Guid(ku.byq()), ku.byr());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cer()), ku.ces());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bys()), ku.byt());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cet()), ku.ceu());
                    _SiteFeatureCollection2013.Add(new Guid(ku.dyt()), ku.byu());
                    _SiteFeatureCollection2013.Add(new Guid(ku.byv()), ku.byw());
                    _SiteFeatureCollection2013.Add(new Guid(ku.byx()), ku.byy());
                    _SiteFeatureCollection2013.Add(new Guid(ku.byz()), ku.bza());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cev()), ku.cew());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cex()), ku.cey());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cez()), ku.cfa());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bzd()), ku.bze());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cfb()), ku.cfc());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cfd()), ku.cfe());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bzf()), ku.bzg());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cff()), ku.cfg());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bzh()), ku.bzi());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bzj()), ku.bzk());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bzl()), ku.bzm());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cfh()), ku.cfi());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bzn()), ku.bzo());
                    // The same key call as the ku.bzp() pair in the first block, but with ku.cfj()
                    // as the value instead of ku.bzq(). Since this dictionary already holds the
                    // key when the merge runs, this value is kept and the first block's value is
                    // skipped.
                    _SiteFeatureCollection2013.Add(new Guid(ku.bzp()), ku.cfj());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bzr()), ku.bzs());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cfk()), ku.cfl());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bzt()), ku.bzu());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bzv()), ku.bzw());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cfm()), ku.cfn());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bzx()), ku.bzy());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cfo()), ku.cfp());
                    _SiteFeatureCollection2013.Add(new Guid(ku.bzz()), ku.caa());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cfq()), ku.cfr());
                    // The key calls ku.dyu() here and ku.dyv() further down appear only in this
                    // block. Like the other new pairs, they are present in the result whether or
                    // not the merge runs.
                    _SiteFeatureCollection2013.Add(new Guid(ku.dyu()), ku.cfs());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cab()), ku.cac());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cad()), ku.cae());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cft()), ku.cfu());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cfv()), ku.cfw());
                    _SiteFeatureCollection2013.Add(new Guid(ku.caf()), ku.cag());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cah()), ku.cai());
                    _SiteFeatureCollection2013.Add(new Guid(ku.caj()), ku.cak());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cal()), ku.cam());
                    _SiteFeatureCollection2013.Add(new Guid(ku.can()), ku.cao());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cap()), ku.caq());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cfx()), ku.cfy());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cfz()), ku.cga());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cgb()), ku.cgc());
                    _SiteFeatureCollection2013.Add(new Guid(ku.car()), ku.cas());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cat()), ku.cau());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cax()), ku.cay());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cgd()), ku.cge());
                    _SiteFeatureCollection2013.Add(new Guid(ku.caz()), ku.cba());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cbb()), ku.cbc());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cgf()), ku.cgg());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cbd()), ku.cbe());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cbf()), ku.cbg());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cbh()), ku.cbi());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cgh()), ku.cgi());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cgj()), ku.cgk());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cbj()), ku.cbk());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cgl()), ku.cgm());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cgn()), ku.cgo());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cbn()), ku.cbo());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cbp()), ku.cbq());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cgp()), ku.cgq());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cgr()), ku.cgs());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cbr()), ku.cbs());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cgt()), ku.cgu());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cbt()), ku.cbu());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cbv()), ku.cbw());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cbx()), ku.cby());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cgv()), ku.cgw());
                    _SiteFeatureCollection2013.Add(new Guid(ku.dyv()), ku.cgx());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cbz()), ku.cca());
                    _SiteFeatureCollection2013.Add(new Guid(ku.ccb()), ku.ccc());
                    _SiteFeatureCollection2013.Add(new Guid(ku.ccd()), ku.cce());
                    _SiteFeatureCollection2013.Add(new Guid(ku.ccf()), ku.ccg());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cch()), ku.cci());
                    _SiteFeatureCollection2013.Add(new Guid(ku.ccj()), ku.cck());
                    // Pairs ku.ccl() with ku.cgy() where the first block used ku.ccm(). This value
                    // is the one kept after the merge, for the same reason as the ku.bzp() entry.
                    _SiteFeatureCollection2013.Add(new Guid(ku.ccl()), ku.cgy());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cgz()), ku.cha());
                    _SiteFeatureCollection2013.Add(new Guid(ku.ccn()), ku.cco());
                    _SiteFeatureCollection2013.Add(new Guid(ku.chb()), ku.chc());
                    _SiteFeatureCollection2013.Add(new Guid(ku.chd()), ku.che());
                    _SiteFeatureCollection2013.Add(new Guid(ku.ccp()), ku.ccq());
                    _SiteFeatureCollection2013.Add(new Guid(ku.chf()), ku.chg());
                    _SiteFeatureCollection2013.Add(new Guid(ku.chh()), ku.chi());
                    _SiteFeatureCollection2013.Add(new Guid(ku.ccr()), ku.ccs());
                    _SiteFeatureCollection2013.Add(new Guid(ku.chj()), ku.chk());
                    _SiteFeatureCollection2013.Add(new Guid(ku.chl()), ku.chm());
                    _SiteFeatureCollection2013.Add(new Guid(ku.ccv()), ku.ccw());
                    _SiteFeatureCollection2013.Add(new Guid(ku.ccx()), ku.ccy());
                    _SiteFeatureCollection2013.Add(new Guid(ku.chn()), ku.cho());
                    _SiteFeatureCollection2013.Add(new Guid(ku.chp()), ku.chq());
                    _SiteFeatureCollection2013.Add(new Guid(ku.chr()), ku.chs());
                    _SiteFeatureCollection2013.Add(new Guid(ku.ccz()), ku.cda());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cdb()), ku.cdc());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cdd()), ku.cde());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cdf()), ku.cdg());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cdh()), ku.cdi());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cdj()), ku.cdk());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cdl()), ku.cdm());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cht()), ku.chu());
                    _SiteFeatureCollection2013.Add(new Guid(ku.chv()), ku.chw());
                    _SiteFeatureCollection2013.Add(new Guid(ku.chx()), ku.chy());
                    _SiteFeatureCollection2013.Add(new Guid(ku.chz()), ku.cia());
                    _SiteFeatureCollection2013.Add(new Guid(ku.cdn()), ku.cdo());
                    // Nothing is assigned from this call, so it must extend
                    // _SiteFeatureCollection2013 in place. Afterwards the field holds the second
                    // block plus those first-block pairs whose GUIDs it lacked, such as the five
                    // keyed by first-block-only calls. This merged dictionary is what the getter
                    // caches and returns. Once the getter exits, nothing in this code still refers
                    // to the first dictionary.
                    AddMissingEntries(_SiteFeatureCollection2013, firstBlock);
                }
                // On a cached read this is the only statement that runs after the test, so
                // repeated reads are cheap and always return the same instance until the field is
                // replaced or emptied.
                return _SiteFeatureCollection2013;
            }
            // Being private, this setter lets only code inside SPFeatureCache replace the cache.
            // Assigning null or an empty dictionary makes the next get rebuild both blocks.
            // Assigning a non-empty dictionary makes the getter return it unchanged instead of
            // building.
            private set
            {
                // The reference is stored directly, with no copy or validation. Whoever passes the
                // dictionary in keeps the ability to change what the getter later returns.
                _SiteFeatureCollection2013 = value;
            }
        }
        #endregion
    }
}
