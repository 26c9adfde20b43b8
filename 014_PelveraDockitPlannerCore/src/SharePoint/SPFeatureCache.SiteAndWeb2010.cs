/*
 * Provides two fixed lookup tables as properties of SPFeatureCache, each mapping Guid keys to
 * string values. On first read, each getter fills its own dictionary from pairs of calls into
 * global::Core.SharePoint.ku. In each pair, one result goes through the Guid constructor to make
 * the key and the other becomes the value. The filled dictionary is kept in a backing field, and
 * that same instance is returned on every later read until it is null or empty again. The two
 * properties use separate fields and can be read in any order. Only the class itself can replace
 * either table, through the private setters.
 */
using System;
using System.Collections.Generic;
using Microsoft.SharePoint.Client;

namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    public partial class SPFeatureCache
    {
        /// <summary>
        /// Holds 83 entries once filled. Reading it hands out the live dictionary from the backing
        /// field, not a copy. A caller that adds or removes entries therefore changes what every
        /// later reader sees. A caller that clears it makes the next read rebuild the full table.
        /// </summary>
        public Dictionary<Guid, string> SiteFeatureCollection2010
        {
            get
            {
                // Null and empty are treated alike, so either one triggers a fill. Example: on the
                // first read the field is null, the 83 Adds run and Count becomes 83. A second
                // read sees Count 83 and goes straight to the return. If the dictionary is emptied
                // later, Count 0 sends the next read through the Adds again.
                if(_SiteFeatureCollection2010 == null || _SiteFeatureCollection2010.Count == 0)
                {
                    // A new dictionary is created instead of refilling the old one. Any reference
                    // a caller still holds to an emptied instance stays empty and is no longer the
                    // one the property returns.
                    _SiteFeatureCollection2010 = new Dictionary<Guid, string>();
                    // Each line builds one entry: the first call's result is passed to the Guid
                    // constructor as the key, and the second call supplies the string value. The
                    // Guid constructor throws if its argument cannot form a GUID, and
                    // Dictionary.Add throws ArgumentException if the key is already in this table.
                    // Every pair must therefore have a valid and distinct key for the read to
                    // succeed.
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bwz()), global::Core.SharePoint.ku.bxa());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bxb()), global::Core.SharePoint.ku.bxc());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bxd()), global::Core.SharePoint.ku.bxe());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bxh()), global::Core.SharePoint.ku.bxi());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bxj()), global::Core.SharePoint.ku.bxk());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bxl()), global::Core.SharePoint.ku.bxm());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bxn()), global::Core.SharePoint.ku.bxo());
                    // Pairing is positional. A key call is matched only with the value call on the
                    // same line, so moving a call to another line re-labels entries silently and
                    // raises no error.
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.dys()), global::Core.SharePoint.ku.bxp());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bxs()), global::Core.SharePoint.ku.bxt());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bxu()), global::Core.SharePoint.ku.bxv());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bxy()), global::Core.SharePoint.ku.bxz());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.cid()), global::Core.SharePoint.ku.cie());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bya()), global::Core.SharePoint.ku.byb());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.byc()), global::Core.SharePoint.ku.byd());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bye()), global::Core.SharePoint.ku.byf());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.byg()), global::Core.SharePoint.ku.byh());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.byi()), global::Core.SharePoint.ku.byj());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.byk()), global::Core.SharePoint.ku.byl());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.cif()), global::Core.SharePoint.ku.cig());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.byq()), global::Core.SharePoint.ku.byr());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bys()), global::Core.SharePoint.ku.byt());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.dyt()), global::Core.SharePoint.ku.byu());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.byx()), global::Core.SharePoint.ku.byy());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.byz()), global::Core.SharePoint.ku.bza());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bzd()), global::Core.SharePoint.ku.bze());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bzf()), global::Core.SharePoint.ku.bzg());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bzh()), global::Core.SharePoint.ku.bzi());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bzj()), global::Core.SharePoint.ku.bzk());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.cih()), global::Core.SharePoint.ku.cii());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bzl()), global::Core.SharePoint.ku.bzm());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bzn()), global::Core.SharePoint.ku.bzo());
                    // Add checks only keys for duplicates. Two different Guids may map to equal
                    // strings, and both entries are kept.
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bzp()), global::Core.SharePoint.ku.cfj());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bzr()), global::Core.SharePoint.ku.bzs());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bzt()), global::Core.SharePoint.ku.bzu());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bzv()), global::Core.SharePoint.ku.bzw());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bzx()), global::Core.SharePoint.ku.bzy());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bzz()), global::Core.SharePoint.ku.caa());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.cij()), global::Core.SharePoint.ku.cik());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.cab()), global::Core.SharePoint.ku.cac());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.cad()), global::Core.SharePoint.ku.cae());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.cil()), global::Core.SharePoint.ku.cim());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.caf()), global::Core.SharePoint.ku.cag());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.cah()), global::Core.SharePoint.ku.cai());
                    // Dictionary does not define its enumeration order, so code reading this table
                    // should look up by Guid rather than rely on the order of these lines.
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.cal()), global::Core.SharePoint.ku.cam());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.can()), global::Core.SharePoint.ku.cao());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.cap()), global::Core.SharePoint.ku.caq());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.car()), global::Core.SharePoint.ku.cas());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.cat()), global::Core.SharePoint.ku.cau());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.cax()), global::Core.SharePoint.ku.cay());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.caz()), global::Core.SharePoint.ku.cba());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.cbb()), global::Core.SharePoint.ku.cbc());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.cbd()), global::Core.SharePoint.ku.cbe());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.cbf()), global::Core.SharePoint.ku.cbg());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.cbh()), global::Core.SharePoint.ku.cbi());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.cbj()), global::Core.SharePoint.ku.cbk());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.cbn()), global::Core.SharePoint.ku.cbo());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.cin()), global::Core.SharePoint.ku.cio());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.cbp()), global::Core.SharePoint.ku.cbq());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.cbt()), global::Core.SharePoint.ku.cbu());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.cbv()), global::Core.SharePoint.ku.cbw());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.cbx()), global::Core.SharePoint.ku.cby());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.cip()), global::Core.SharePoint.ku.ciq());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.cbz()), global::Core.SharePoint.ku.cca());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.ccb()), global::Core.SharePoint.ku.ccc());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.ccd()), global::Core.SharePoint.ku.cce());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.ccf()), global::Core.SharePoint.ku.ccg());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.cch()), global::Core.SharePoint.ku.cci());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.ccj()), global::Core.SharePoint.ku.cck());
                    // Keys are compared as Guid values, all 128 bits, with the default equality. A
                    // lookup needs a Guid of the same value, not the same object or the same text
                    // form.
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.ccl()), global::Core.SharePoint.ku.cgy());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.ccn()), global::Core.SharePoint.ku.cco());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.ccp()), global::Core.SharePoint.ku.ccq());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.ccr()), global::Core.SharePoint.ku.ccs());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.cct()), global::Core.SharePoint.ku.ccu());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.cir()), global::Core.SharePoint.ku.cis());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.ccv()), global::Core.SharePoint.ku.ccw());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.ccx()), global::Core.SharePoint.ku.ccy());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.ccz()), global::Core.SharePoint.ku.cda());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.cdd()), global::Core.SharePoint.ku.cde());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.cdf()), global::Core.SharePoint.ku.cdg());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.cdh()), global::Core.SharePoint.ku.cdi());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.cdj()), global::Core.SharePoint.ku.cdk());
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.cdl()), global::Core.SharePoint.ku.cdm());
                    // This is the last of the 83 pairs. A pair appended after it must use a Guid
                    // not already in this table, or the first read throws ArgumentException at
                    // that line.
                    _SiteFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.cdn()), global::Core.SharePoint.ku.cdo());
                }
                // When the field was already non-empty, this read makes no calls into ku at all;
                // it only returns the stored instance.
                return _SiteFeatureCollection2010;
                
            }
            // Only SPFeatureCache code can assign here. Assigning null or an empty dictionary does
            // not turn the table off: the next get sees null or Count 0 and rebuilds the 83
            // built-in pairs. Assigning a non-empty dictionary makes the getter return it
            // unchanged, bypassing the built-in pairs completely.
            private set
            {
                // The reference is stored as given with no copy. Later changes made through the
                // passed dictionary show up in what the getter returns.
                _SiteFeatureCollection2010 = value;
            }

        }

        /// <summary>
        /// Holds 101 entries once filled. It follows the same fill-on-empty pattern as
        /// SiteFeatureCollection2010, but clearing, filling or replacing this dictionary leaves the
        /// site table untouched.
        /// </summary>
        public Dictionary<Guid, string> WebFeatureCollection2010
        {
            get
            {
                // The same null-or-empty test as the site table applies. Example: a caller that
                // runs Clear() on the returned web table leaves Count 0, so the next read
                // allocates a new dictionary and re-adds all 101 pairs.
                if (_WebFeatureCollection2010 == null || _WebFeatureCollection2010.Count == 0)
                {
                    _WebFeatureCollection2010 = new Dictionary<Guid, string>();
                    // Duplicate checks apply only within one dictionary. The same Guid could
                    // appear both here and in the site table without any error, and a lookup must
                    // pick the right table.
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.є()), global::Core.SharePoint.ku.ѕ());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.і()), global::Core.SharePoint.ku.ї());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.ј()), global::Core.SharePoint.ku.bqz());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.њ()), global::Core.SharePoint.ku.ћ());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.ќ()), global::Core.SharePoint.ku.ў());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.џ()), global::Core.SharePoint.ku.Ґ());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.ґ()), global::Core.SharePoint.ku.Ғ());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.ғ()), global::Core.SharePoint.ku.Җ());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.җ()), global::Core.SharePoint.ku.Қ());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.қ()), global::Core.SharePoint.ku.Ҝ());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.ҝ()), global::Core.SharePoint.ku.Ң());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.ң()), global::Core.SharePoint.ku.Ү());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.ү()), global::Core.SharePoint.ku.Ұ());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.ұ()), global::Core.SharePoint.ku.Ҳ());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.ҳ()), global::Core.SharePoint.ku.Ҹ());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.ҹ()), global::Core.SharePoint.ku.Һ());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.һ()), global::Core.SharePoint.ku.Ә());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.ә()), global::Core.SharePoint.ku.Ө());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.ө()), global::Core.SharePoint.ku.bkk());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bkl()), global::Core.SharePoint.ku.bkm());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bkn()), global::Core.SharePoint.ku.bko());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bkp()), global::Core.SharePoint.ku.bkq());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bkr()), global::Core.SharePoint.ku.bks());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bkt()), global::Core.SharePoint.ku.bku());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bkv()), global::Core.SharePoint.ku.bkw());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bkx()), global::Core.SharePoint.ku.bky());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bkz()), global::Core.SharePoint.ku.bla());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.blb()), global::Core.SharePoint.ku.blc());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bld()), global::Core.SharePoint.ku.ble());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.blf()), global::Core.SharePoint.ku.blg());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.blh()), global::Core.SharePoint.ku.bli());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.blj()), global::Core.SharePoint.ku.blk());
                    // A lookup for a Guid not in this table should use TryGetValue or ContainsKey,
                    // because the Dictionary indexer throws KeyNotFoundException for a missing
                    // key.
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bll()), global::Core.SharePoint.ku.blm());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bln()), global::Core.SharePoint.ku.blo());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.blp()), global::Core.SharePoint.ku.blq());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.blr()), global::Core.SharePoint.ku.bls());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.blt()), global::Core.SharePoint.ku.blu());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.blv()), global::Core.SharePoint.ku.blw());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.blx()), global::Core.SharePoint.ku.bly());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.blz()), global::Core.SharePoint.ku.bma());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bmb()), global::Core.SharePoint.ku.bmc());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bmd()), global::Core.SharePoint.ku.bme());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bmf()), global::Core.SharePoint.ku.bmg());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bmj()), global::Core.SharePoint.ku.bmk());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bml()), global::Core.SharePoint.ku.bmm());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bmn()), global::Core.SharePoint.ku.bmo());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bmp()), global::Core.SharePoint.ku.bmq());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bmr()), global::Core.SharePoint.ku.bms());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bmt()), global::Core.SharePoint.ku.bmu());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bmv()), global::Core.SharePoint.ku.bmw());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bmx()), global::Core.SharePoint.ku.bmy());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bmz()), global::Core.SharePoint.ku.bna());
                    // Every value here is stored as given from its paired call. The dictionary
                    // does not check, trim or change the strings, so lookups return exactly what
                    // the value call produced.
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bnb()), global::Core.SharePoint.ku.bnc());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bnd()), global::Core.SharePoint.ku.bne());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bnf()), global::Core.SharePoint.ku.bng());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bnh()), global::Core.SharePoint.ku.bni());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bnj()), global::Core.SharePoint.ku.bnk());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bnl()), global::Core.SharePoint.ku.bnm());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bnn()), global::Core.SharePoint.ku.bno());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bnp()), global::Core.SharePoint.ku.bnq());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bnr()), global::Core.SharePoint.ku.bns());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bnt()), global::Core.SharePoint.ku.bnu());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bnv()), global::Core.SharePoint.ku.bnw());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bnx()), global::Core.SharePoint.ku.bny());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bnz()), global::Core.SharePoint.ku.boa());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bob()), global::Core.SharePoint.ku.boc());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bod()), global::Core.SharePoint.ku.boe());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bof()), global::Core.SharePoint.ku.bog());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.boh()), global::Core.SharePoint.ku.boi());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.boj()), global::Core.SharePoint.ku.bok());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bon()), global::Core.SharePoint.ku.boo());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bop()), global::Core.SharePoint.ku.boq());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bor()), global::Core.SharePoint.ku.bos());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bot()), global::Core.SharePoint.ku.bou());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bov()), global::Core.SharePoint.ku.bow());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.box()), global::Core.SharePoint.ku.boy());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bpb()), global::Core.SharePoint.ku.bpc());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bpd()), global::Core.SharePoint.ku.bpe());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bpf()), global::Core.SharePoint.ku.bpg());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bph()), global::Core.SharePoint.ku.bpi());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bpj()), global::Core.SharePoint.ku.bpk());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bpl()), global::Core.SharePoint.ku.dyq());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bpm()), global::Core.SharePoint.ku.bpn());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bpq()), global::Core.SharePoint.ku.bpr());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bps()), global::Core.SharePoint.ku.bpt());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bpu()), global::Core.SharePoint.ku.bpv());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bpw()), global::Core.SharePoint.ku.bpx());
                    // Where a new pair is inserted in this list does not matter to lookups. Only a
                    // distinct key and the correct key-to-value pairing on its own line matter.
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.cib()), global::Core.SharePoint.ku.cic());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bpy()), global::Core.SharePoint.ku.bpz());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bqa()), global::Core.SharePoint.ku.bqb());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bqc()), global::Core.SharePoint.ku.bqd());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bqe()), global::Core.SharePoint.ku.bqf());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bqg()), global::Core.SharePoint.ku.bvs());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bqi()), global::Core.SharePoint.ku.bqj());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bqk()), global::Core.SharePoint.ku.bql());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bqm()), global::Core.SharePoint.ku.bqn());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bqo()), global::Core.SharePoint.ku.bqp());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bqq()), global::Core.SharePoint.ku.dyr());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bqr()), global::Core.SharePoint.ku.bqs());
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bqv()), global::Core.SharePoint.ku.bqw());
                    // This is the last of the 101 pairs. When it completes, Count is 101, and
                    // every later read skips the fill until the table is emptied or set to null.
                    _WebFeatureCollection2010.Add(new Guid(global::Core.SharePoint.ku.bqx()), global::Core.SharePoint.ku.bqy());
                }
                // Callers share this instance. A caller that needs its own editable table can copy
                // it, for example with new Dictionary<Guid, string>(WebFeatureCollection2010),
                // which leaves the stored 101 entries unchanged.
                return _WebFeatureCollection2010;

            }
            // Example: assigning a dictionary with one entry makes the getter return just that
            // entry, because Count 1 fails the rebuild test. Assigning one with no entries leads
            // the next read to replace it with the 101 built-in pairs.
            private set
            {
                // Null is accepted here. It has effect only at the next get, which treats it as a
                // request to rebuild.
                _WebFeatureCollection2010 = value;
            }

        }

    }
}
