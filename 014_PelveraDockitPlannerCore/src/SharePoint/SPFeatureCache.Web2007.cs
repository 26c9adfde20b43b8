/*
 * Lazily builds and caches a table that maps Guid keys to strings, where every key text and every
 * value text comes from a parameterless call on ku. The getter fills the table in two passes. It
 * builds a first table of 105 entries, sets it aside, builds a second table of 180 entries in its
 * place, and then hands both to AddMissingEntries with the second table as the first argument. The
 * cached field is state shared by the getter and the private setter. The getter rebuilds only when
 * that field is null or empty, so both passes run again after a caller empties the returned table
 * or the setter stores an empty one.
 */
using System.Collections.Generic;
using Core.SharePoint;
using System;

namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    public partial class SPFeatureCache
    {
        /// <summary>
        /// Returns the cached dictionary itself, not a copy, so additions or removals made by any
        /// caller stay in the cache and are seen by every later reader. Each key is built by new
        /// Guid over a ku string. That constructor throws ArgumentNullException for null and
        /// FormatException for text that is not a Guid format it accepts. Values are stored exactly
        /// as the ku calls return them.
        /// </summary>
        public Dictionary<Guid, string> WebFeatureCollection2007
        {
            // Once a non-empty table is cached, each get returns that same reference at once,
            // without calling ku again or allocating anything.
            get
            {
                // Example: on the first get the field is null, so both passes run and the table is
                // filled. If a caller later calls Clear on the returned table, Count is 0 and the
                // next get rebuilds from scratch. A one-entry table stored through the setter is
                // returned as is, with no build.
                if (_WebFeatureCollection2007 == null || _WebFeatureCollection2007.Count == 0)
                {
                    // The first pass writes straight into the field, so the field holds the table
                    // while it is being filled. If an Add throws after at least one Add has
                    // succeeded, the field is left pointing at a partial table whose Count is
                    // above zero, and later gets return it without rebuilding.
                    _WebFeatureCollection2007 = new Dictionary<Guid, string>();

                    // Each line pairs a key call with a value call. Dictionary.Add throws
                    // ArgumentException when two keys in the same table compare equal, so a new
                    // line must produce a Guid not already added in this pass. Guid parsing
                    // ignores the letter case of hex digits, so strings that differ only in case
                    // give the same key.
                    _WebFeatureCollection2007.Add(new Guid(ku.є()), ku.ѕ());
                    _WebFeatureCollection2007.Add(new Guid(ku.і()), ku.ї());
                    // This pass pairs the ku.ј() key call with ku.љ(), while the second pass pairs
                    // the same key call with ku.bqz(), so the two tables can hold different values
                    // under this key.
                    _WebFeatureCollection2007.Add(new Guid(ku.ј()), ku.љ());
                    _WebFeatureCollection2007.Add(new Guid(ku.њ()), ku.ћ());
                    _WebFeatureCollection2007.Add(new Guid(ku.ќ()), ku.ў());
                    _WebFeatureCollection2007.Add(new Guid(ku.џ()), ku.Ґ());
                    _WebFeatureCollection2007.Add(new Guid(ku.ґ()), ku.Ғ());
                    _WebFeatureCollection2007.Add(new Guid(ku.ғ()), ku.Җ());
                    _WebFeatureCollection2007.Add(new Guid(ku.җ()), ku.Қ());
                    _WebFeatureCollection2007.Add(new Guid(ku.қ()), ku.Ҝ());
                    _WebFeatureCollection2007.Add(new Guid(ku.ҝ()), ku.Ң());
                    _WebFeatureCollection2007.Add(new Guid(ku.ң()), ku.Ү());
                    _WebFeatureCollection2007.Add(new Guid(ku.ү()), ku.Ұ());
                    _WebFeatureCollection2007.Add(new Guid(ku.ұ()), ku.Ҳ());
                    _WebFeatureCollection2007.Add(new Guid(ku.ҳ()), ku.Ҹ());
                    _WebFeatureCollection2007.Add(new Guid(ku.ҹ()), ku.Һ());
                    _WebFeatureCollection2007.Add(new Guid(ku.һ()), ku.Ә());
                    _WebFeatureCollection2007.Add(new Guid(ku.ә()), ku.Ө());
                    _WebFeatureCollection2007.Add(new Guid(ku.ө()), ku.bkk());
                    _WebFeatureCollection2007.Add(new Guid(ku.bkl()), ku.bkm());
                    _WebFeatureCollection2007.Add(new Guid(ku.bkn()), ku.bko());
                    _WebFeatureCollection2007.Add(new Guid(ku.bkp()), ku.bkq());
                    _WebFeatureCollection2007.Add(new Guid(ku.bkr()), ku.bks());
                    _WebFeatureCollection2007.Add(new Guid(ku.bkt()), ku.bku());
                    _WebFeatureCollection2007.Add(new Guid(ku.bkv()), ku.bkw());
                    _WebFeatureCollection2007.Add(new Guid(ku.bkx()), ku.bky());
                    _WebFeatureCollection2007.Add(new Guid(ku.bkz()), ku.bla());
                    _WebFeatureCollection2007.Add(new Guid(ku.blb()), ku.blc());
                    _WebFeatureCollection2007.Add(new Guid(ku.bld()), ku.ble());
                    _WebFeatureCollection2007.Add(new Guid(ku.blf()), ku.blg());
                    _WebFeatureCollection2007.Add(new Guid(ku.blh()), ku.bli());
                    _WebFeatureCollection2007.Add(new Guid(ku.blj()), ku.blk());
                    _WebFeatureCollection2007.Add(new Guid(ku.bll()), ku.blm());
                    _WebFeatureCollection2007.Add(new Guid(ku.bln()), ku.blo());
                    _WebFeatureCollection2007.Add(new Guid(ku.blp()), ku.blq());
                    _WebFeatureCollection2007.Add(new Guid(ku.blr()), ku.bls());
                    _WebFeatureCollection2007.Add(new Guid(ku.blt()), ku.blu());
                    _WebFeatureCollection2007.Add(new Guid(ku.blv()), ku.blw());
                    _WebFeatureCollection2007.Add(new Guid(ku.blx()), ku.bly());
                    _WebFeatureCollection2007.Add(new Guid(ku.blz()), ku.bma());
                    _WebFeatureCollection2007.Add(new Guid(ku.bmb()), ku.bmc());
                    _WebFeatureCollection2007.Add(new Guid(ku.bmd()), ku.bme());
                    _WebFeatureCollection2007.Add(new Guid(ku.bmf()), ku.bmg());
                    // The ku.bmh() key call is made only in this first pass. The second table
                    // never adds it, so this entry can reach the returned table only through
                    // AddMissingEntries.
                    _WebFeatureCollection2007.Add(new Guid(ku.bmh()), ku.bmi());
                    _WebFeatureCollection2007.Add(new Guid(ku.bmj()), ku.bmk());
                    _WebFeatureCollection2007.Add(new Guid(ku.bml()), ku.bmm());
                    _WebFeatureCollection2007.Add(new Guid(ku.bmn()), ku.bmo());
                    _WebFeatureCollection2007.Add(new Guid(ku.bmp()), ku.bmq());
                    _WebFeatureCollection2007.Add(new Guid(ku.bmr()), ku.bms());
                    _WebFeatureCollection2007.Add(new Guid(ku.bmt()), ku.bmu());
                    _WebFeatureCollection2007.Add(new Guid(ku.bmv()), ku.bmw());
                    _WebFeatureCollection2007.Add(new Guid(ku.bmx()), ku.bmy());
                    _WebFeatureCollection2007.Add(new Guid(ku.bmz()), ku.bna());
                    _WebFeatureCollection2007.Add(new Guid(ku.bnb()), ku.bnc());
                    _WebFeatureCollection2007.Add(new Guid(ku.bnd()), ku.bne());
                    _WebFeatureCollection2007.Add(new Guid(ku.bnf()), ku.bng());
                    _WebFeatureCollection2007.Add(new Guid(ku.bnh()), ku.bni());
                    _WebFeatureCollection2007.Add(new Guid(ku.bnj()), ku.bnk());
                    _WebFeatureCollection2007.Add(new Guid(ku.bnl()), ku.bnm());
                    _WebFeatureCollection2007.Add(new Guid(ku.bnn()), ku.bno());
                    _WebFeatureCollection2007.Add(new Guid(ku.bnp()), ku.bnq());
                    _WebFeatureCollection2007.Add(new Guid(ku.bnr()), ku.bns());
                    _WebFeatureCollection2007.Add(new Guid(ku.bnt()), ku.bnu());
                    _WebFeatureCollection2007.Add(new Guid(ku.bnv()), ku.bnw());
                    _WebFeatureCollection2007.Add(new Guid(ku.bnx()), ku.bny());
                    _WebFeatureCollection2007.Add(new Guid(ku.bnz()), ku.boa());
                    _WebFeatureCollection2007.Add(new Guid(ku.bob()), ku.boc());
                    _WebFeatureCollection2007.Add(new Guid(ku.bod()), ku.boe());
                    _WebFeatureCollection2007.Add(new Guid(ku.bof()), ku.bog());
                    _WebFeatureCollection2007.Add(new Guid(ku.boh()), ku.boi());
                    _WebFeatureCollection2007.Add(new Guid(ku.boj()), ku.bok());
                    _WebFeatureCollection2007.Add(new Guid(ku.bol()), ku.bom());
                    _WebFeatureCollection2007.Add(new Guid(ku.bon()), ku.boo());
                    _WebFeatureCollection2007.Add(new Guid(ku.bop()), ku.boq());
                    _WebFeatureCollection2007.Add(new Guid(ku.bor()), ku.bos());
                    _WebFeatureCollection2007.Add(new Guid(ku.bot()), ku.bou());
                    _WebFeatureCollection2007.Add(new Guid(ku.bov()), ku.bow());
                    _WebFeatureCollection2007.Add(new Guid(ku.box()), ku.boy());
                    _WebFeatureCollection2007.Add(new Guid(ku.boz()), ku.bpa());
                    _WebFeatureCollection2007.Add(new Guid(ku.bpb()), ku.bpc());
                    _WebFeatureCollection2007.Add(new Guid(ku.bpd()), ku.bpe());
                    _WebFeatureCollection2007.Add(new Guid(ku.bpf()), ku.bpg());
                    _WebFeatureCollection2007.Add(new Guid(ku.bph()), ku.bpi());
                    _WebFeatureCollection2007.Add(new Guid(ku.bpj()), ku.bpk());
                    // The value call ku.dyq() falls outside the run of neighbouring names. The
                    // second pass repeats this exact pairing, and the same holds for the ku.bqq()
                    // and ku.dyr() pairing further down.
                    _WebFeatureCollection2007.Add(new Guid(ku.bpl()), ku.dyq());
                    _WebFeatureCollection2007.Add(new Guid(ku.bpm()), ku.bpn());
                    // The ku.bpo() key call, like ku.bmh(), appears only in this first pass and is
                    // never added to the second table.
                    _WebFeatureCollection2007.Add(new Guid(ku.bpo()), ku.bpp());
                    _WebFeatureCollection2007.Add(new Guid(ku.bpq()), ku.bpr());
                    _WebFeatureCollection2007.Add(new Guid(ku.bps()), ku.bpt());
                    _WebFeatureCollection2007.Add(new Guid(ku.bpu()), ku.bpv());
                    _WebFeatureCollection2007.Add(new Guid(ku.bpw()), ku.bpx());
                    _WebFeatureCollection2007.Add(new Guid(ku.bpy()), ku.bpz());
                    _WebFeatureCollection2007.Add(new Guid(ku.bqa()), ku.bqb());
                    _WebFeatureCollection2007.Add(new Guid(ku.bqc()), ku.bqd());
                    _WebFeatureCollection2007.Add(new Guid(ku.bqe()), ku.bqf());
                    // The second pass pairs the ku.bqg() key call with ku.bvs() instead of
                    // ku.bqh(), which is the other key call whose value differs between the two
                    // tables.
                    _WebFeatureCollection2007.Add(new Guid(ku.bqg()), ku.bqh());
                    _WebFeatureCollection2007.Add(new Guid(ku.bqi()), ku.bqj());
                    _WebFeatureCollection2007.Add(new Guid(ku.bqk()), ku.bql());
                    _WebFeatureCollection2007.Add(new Guid(ku.bqm()), ku.bqn());
                    _WebFeatureCollection2007.Add(new Guid(ku.bqo()), ku.bqp());
                    _WebFeatureCollection2007.Add(new Guid(ku.bqq()), ku.dyr());
                    _WebFeatureCollection2007.Add(new Guid(ku.bqr()), ku.bqs());
                    _WebFeatureCollection2007.Add(new Guid(ku.bqt()), ku.bqu());
                    _WebFeatureCollection2007.Add(new Guid(ku.bqv()), ku.bqw());
                    // This is the last first-pass entry. None of the 105 entries above is read
                    // back before the field is replaced.
                    _WebFeatureCollection2007.Add(new Guid(ku.bqx()), ku.bqy());
                    // Holds on to the first-pass table before the field is reassigned. After the
                    // next statement, this local is the only reference to that table, and it is
                    // used only as the second argument to AddMissingEntries.
                    Dictionary<Guid, string> earlierEntries = _WebFeatureCollection2007;
                    // A fresh empty table is needed here. Re-adding the repeated key calls into
                    // the first table would make each of them throw ArgumentException, so the
                    // second pass must start from zero entries.
                    _WebFeatureCollection2007 = new Dictionary<Guid, string>();
                    // The second pass repeats 103 of the first pass's 105 key calls and adds 77
                    // key calls the first pass never makes, for 180 Add calls in all. Duplicates
                    // are checked only against entries within this pass.
                    _WebFeatureCollection2007.Add(new Guid(ku.є()), ku.ѕ());
                    _WebFeatureCollection2007.Add(new Guid(ku.і()), ku.ї());
                    // Same key call as the first pass's third entry, but with the value ku.bqz().
                    // After this pass the cached table carries this value, not ku.љ().
                    _WebFeatureCollection2007.Add(new Guid(ku.ј()), ku.bqz());
                    _WebFeatureCollection2007.Add(new Guid(ku.њ()), ku.ћ());
                    _WebFeatureCollection2007.Add(new Guid(ku.ќ()), ku.ў());
                    _WebFeatureCollection2007.Add(new Guid(ku.џ()), ku.Ґ());
                    _WebFeatureCollection2007.Add(new Guid(ku.ґ()), ku.Ғ());
                    _WebFeatureCollection2007.Add(new Guid(ku.ғ()), ku.Җ());
                    _WebFeatureCollection2007.Add(new Guid(ku.җ()), ku.Қ());
                    _WebFeatureCollection2007.Add(new Guid(ku.қ()), ku.Ҝ());
                    _WebFeatureCollection2007.Add(new Guid(ku.ҝ()), ku.Ң());
                    _WebFeatureCollection2007.Add(new Guid(ku.ң()), ku.Ү());
                    _WebFeatureCollection2007.Add(new Guid(ku.ү()), ku.Ұ());
                    _WebFeatureCollection2007.Add(new Guid(ku.ұ()), ku.Ҳ());
                    _WebFeatureCollection2007.Add(new Guid(ku.ҳ()), ku.Ҹ());
                    _WebFeatureCollection2007.Add(new Guid(ku.ҹ()), ku.Һ());
                    _WebFeatureCollection2007.Add(new Guid(ku.һ()), ku.Ә());
                    _WebFeatureCollection2007.Add(new Guid(ku.ә()), ku.Ө());
                    _WebFeatureCollection2007.Add(new Guid(ku.ө()), ku.bkk());
                    _WebFeatureCollection2007.Add(new Guid(ku.bkl()), ku.bkm());
                    _WebFeatureCollection2007.Add(new Guid(ku.bkn()), ku.bko());
                    _WebFeatureCollection2007.Add(new Guid(ku.bkp()), ku.bkq());
                    _WebFeatureCollection2007.Add(new Guid(ku.bkr()), ku.bks());
                    _WebFeatureCollection2007.Add(new Guid(ku.bkt()), ku.bku());
                    // This is the first key call not made in the first pass. New pairs like this
                    // one are mixed in between the repeated pairs and need only differ from the
                    // other keys in this second table.
                    _WebFeatureCollection2007.Add(new Guid(ku.bra()), ku.brb());
                    _WebFeatureCollection2007.Add(new Guid(ku.bkv()), ku.bkw());
                    _WebFeatureCollection2007.Add(new Guid(ku.bkx()), ku.bky());
                    _WebFeatureCollection2007.Add(new Guid(ku.brc()), ku.brd());
                    _WebFeatureCollection2007.Add(new Guid(ku.bkz()), ku.bla());
                    _WebFeatureCollection2007.Add(new Guid(ku.blb()), ku.blc());
                    _WebFeatureCollection2007.Add(new Guid(ku.bld()), ku.ble());
                    _WebFeatureCollection2007.Add(new Guid(ku.bre()), ku.brf());
                    _WebFeatureCollection2007.Add(new Guid(ku.blf()), ku.blg());
                    _WebFeatureCollection2007.Add(new Guid(ku.blh()), ku.bli());
                    _WebFeatureCollection2007.Add(new Guid(ku.brg()), ku.brh());
                    _WebFeatureCollection2007.Add(new Guid(ku.blj()), ku.blk());
                    _WebFeatureCollection2007.Add(new Guid(ku.bri()), ku.brj());
                    _WebFeatureCollection2007.Add(new Guid(ku.bll()), ku.blm());
                    _WebFeatureCollection2007.Add(new Guid(ku.brk()), ku.brl());
                    _WebFeatureCollection2007.Add(new Guid(ku.brm()), ku.brn());
                    _WebFeatureCollection2007.Add(new Guid(ku.bro()), ku.brp());
                    _WebFeatureCollection2007.Add(new Guid(ku.bln()), ku.blo());
                    _WebFeatureCollection2007.Add(new Guid(ku.blp()), ku.blq());
                    _WebFeatureCollection2007.Add(new Guid(ku.brq()), ku.brr());
                    _WebFeatureCollection2007.Add(new Guid(ku.brs()), ku.brt());
                    _WebFeatureCollection2007.Add(new Guid(ku.bru()), ku.brv());
                    _WebFeatureCollection2007.Add(new Guid(ku.blr()), ku.bls());
                    _WebFeatureCollection2007.Add(new Guid(ku.brw()), ku.brx());
                    _WebFeatureCollection2007.Add(new Guid(ku.blt()), ku.blu());
                    _WebFeatureCollection2007.Add(new Guid(ku.blv()), ku.blw());
                    _WebFeatureCollection2007.Add(new Guid(ku.blx()), ku.bly());
                    _WebFeatureCollection2007.Add(new Guid(ku.blz()), ku.bma());
                    _WebFeatureCollection2007.Add(new Guid(ku.bmb()), ku.bmc());
                    _WebFeatureCollection2007.Add(new Guid(ku.bmd()), ku.bme());
                    _WebFeatureCollection2007.Add(new Guid(ku.bry()), ku.brz());
                    _WebFeatureCollection2007.Add(new Guid(ku.bmf()), ku.bmg());
                    _WebFeatureCollection2007.Add(new Guid(ku.bmj()), ku.bmk());
                    _WebFeatureCollection2007.Add(new Guid(ku.bml()), ku.bmm());
                    // Another new key call mixed into the second pass. Its position among the
                    // repeated pairs only sets insertion order and has no effect on lookups.
                    _WebFeatureCollection2007.Add(new Guid(ku.bsa()), ku.bsb());
                    _WebFeatureCollection2007.Add(new Guid(ku.bmn()), ku.bmo());
                    _WebFeatureCollection2007.Add(new Guid(ku.bsc()), ku.bsd());
                    _WebFeatureCollection2007.Add(new Guid(ku.bmp()), ku.bmq());
                    _WebFeatureCollection2007.Add(new Guid(ku.bmr()), ku.bms());
                    _WebFeatureCollection2007.Add(new Guid(ku.bmt()), ku.bmu());
                    _WebFeatureCollection2007.Add(new Guid(ku.bmv()), ku.bmw());
                    _WebFeatureCollection2007.Add(new Guid(ku.bse()), ku.bsf());
                    _WebFeatureCollection2007.Add(new Guid(ku.bmx()), ku.bmy());
                    _WebFeatureCollection2007.Add(new Guid(ku.bsg()), ku.bsh());
                    _WebFeatureCollection2007.Add(new Guid(ku.bsi()), ku.bsj());
                    _WebFeatureCollection2007.Add(new Guid(ku.bsk()), ku.bsl());
                    _WebFeatureCollection2007.Add(new Guid(ku.bsm()), ku.bsn());
                    _WebFeatureCollection2007.Add(new Guid(ku.bmz()), ku.bna());
                    _WebFeatureCollection2007.Add(new Guid(ku.bso()), ku.bsp());
                    _WebFeatureCollection2007.Add(new Guid(ku.bsq()), ku.bsr());
                    _WebFeatureCollection2007.Add(new Guid(ku.bss()), ku.bst());
                    _WebFeatureCollection2007.Add(new Guid(ku.bsu()), ku.bsv());
                    _WebFeatureCollection2007.Add(new Guid(ku.bsw()), ku.bsx());
                    _WebFeatureCollection2007.Add(new Guid(ku.bsy()), ku.bsz());
                    _WebFeatureCollection2007.Add(new Guid(ku.bta()), ku.btb());
                    _WebFeatureCollection2007.Add(new Guid(ku.bnb()), ku.bnc());
                    _WebFeatureCollection2007.Add(new Guid(ku.btc()), ku.btd());
                    _WebFeatureCollection2007.Add(new Guid(ku.bnd()), ku.bne());
                    _WebFeatureCollection2007.Add(new Guid(ku.bte()), ku.btf());
                    _WebFeatureCollection2007.Add(new Guid(ku.bnf()), ku.bng());
                    _WebFeatureCollection2007.Add(new Guid(ku.btg()), ku.bth());
                    _WebFeatureCollection2007.Add(new Guid(ku.bnh()), ku.bni());
                    _WebFeatureCollection2007.Add(new Guid(ku.bti()), ku.btj());
                    _WebFeatureCollection2007.Add(new Guid(ku.btk()), ku.btl());
                    _WebFeatureCollection2007.Add(new Guid(ku.btm()), ku.btn());
                    _WebFeatureCollection2007.Add(new Guid(ku.bnj()), ku.bnk());
                    _WebFeatureCollection2007.Add(new Guid(ku.bnl()), ku.bnm());
                    _WebFeatureCollection2007.Add(new Guid(ku.bnn()), ku.bno());
                    _WebFeatureCollection2007.Add(new Guid(ku.bnp()), ku.bnq());
                    _WebFeatureCollection2007.Add(new Guid(ku.bnr()), ku.bns());
                    _WebFeatureCollection2007.Add(new Guid(ku.bnt()), ku.bnu());
                    _WebFeatureCollection2007.Add(new Guid(ku.bnv()), ku.bnw());
                    _WebFeatureCollection2007.Add(new Guid(ku.bnx()), ku.bny());
                    _WebFeatureCollection2007.Add(new Guid(ku.bnz()), ku.boa());
                    _WebFeatureCollection2007.Add(new Guid(ku.bob()), ku.boc());
                    _WebFeatureCollection2007.Add(new Guid(ku.bto()), ku.btp());
                    _WebFeatureCollection2007.Add(new Guid(ku.bod()), ku.boe());
                    _WebFeatureCollection2007.Add(new Guid(ku.bof()), ku.bog());
                    _WebFeatureCollection2007.Add(new Guid(ku.boh()), ku.boi());
                    _WebFeatureCollection2007.Add(new Guid(ku.btq()), ku.btr());
                    _WebFeatureCollection2007.Add(new Guid(ku.bts()), ku.btt());
                    _WebFeatureCollection2007.Add(new Guid(ku.btu()), ku.btv());
                    _WebFeatureCollection2007.Add(new Guid(ku.btw()), ku.btx());
                    _WebFeatureCollection2007.Add(new Guid(ku.boj()), ku.bok());
                    _WebFeatureCollection2007.Add(new Guid(ku.bol()), ku.bom());
                    _WebFeatureCollection2007.Add(new Guid(ku.bon()), ku.boo());
                    _WebFeatureCollection2007.Add(new Guid(ku.bty()), ku.btz());
                    _WebFeatureCollection2007.Add(new Guid(ku.bua()), ku.bub());
                    _WebFeatureCollection2007.Add(new Guid(ku.bop()), ku.boq());
                    _WebFeatureCollection2007.Add(new Guid(ku.buc()), ku.bud());
                    _WebFeatureCollection2007.Add(new Guid(ku.bue()), ku.buf());
                    _WebFeatureCollection2007.Add(new Guid(ku.bor()), ku.bos());
                    _WebFeatureCollection2007.Add(new Guid(ku.bug()), ku.buh());
                    _WebFeatureCollection2007.Add(new Guid(ku.bui()), ku.buj());
                    _WebFeatureCollection2007.Add(new Guid(ku.bot()), ku.bou());
                    _WebFeatureCollection2007.Add(new Guid(ku.bov()), ku.bow());
                    _WebFeatureCollection2007.Add(new Guid(ku.box()), ku.boy());
                    _WebFeatureCollection2007.Add(new Guid(ku.boz()), ku.bpa());
                    _WebFeatureCollection2007.Add(new Guid(ku.bpb()), ku.bpc());
                    _WebFeatureCollection2007.Add(new Guid(ku.bpd()), ku.bpe());
                    _WebFeatureCollection2007.Add(new Guid(ku.bpf()), ku.bpg());
                    _WebFeatureCollection2007.Add(new Guid(ku.buk()), ku.bul());
                    _WebFeatureCollection2007.Add(new Guid(ku.bph()), ku.bpi());
                    _WebFeatureCollection2007.Add(new Guid(ku.bum()), ku.bun());
                    _WebFeatureCollection2007.Add(new Guid(ku.buo()), ku.bup());
                    _WebFeatureCollection2007.Add(new Guid(ku.bpj()), ku.bpk());
                    _WebFeatureCollection2007.Add(new Guid(ku.buq()), ku.bur());
                    _WebFeatureCollection2007.Add(new Guid(ku.bus()), ku.but());
                    // Repeats the first pass's ku.bpl() and ku.dyq() pairing unchanged, so both
                    // tables agree on this key.
                    _WebFeatureCollection2007.Add(new Guid(ku.bpl()), ku.dyq());
                    _WebFeatureCollection2007.Add(new Guid(ku.bpm()), ku.bpn());
                    _WebFeatureCollection2007.Add(new Guid(ku.buu()), ku.buv());
                    _WebFeatureCollection2007.Add(new Guid(ku.buw()), ku.bux());
                    _WebFeatureCollection2007.Add(new Guid(ku.buy()), ku.buz());
                    _WebFeatureCollection2007.Add(new Guid(ku.bva()), ku.bvb());
                    _WebFeatureCollection2007.Add(new Guid(ku.bvc()), ku.bvd());
                    _WebFeatureCollection2007.Add(new Guid(ku.bve()), ku.bvf());
                    _WebFeatureCollection2007.Add(new Guid(ku.bpq()), ku.bpr());
                    _WebFeatureCollection2007.Add(new Guid(ku.bvg()), ku.bvh());
                    _WebFeatureCollection2007.Add(new Guid(ku.bps()), ku.bpt());
                    _WebFeatureCollection2007.Add(new Guid(ku.bvi()), ku.bvj());
                    _WebFeatureCollection2007.Add(new Guid(ku.bvk()), ku.bvl());
                    _WebFeatureCollection2007.Add(new Guid(ku.bpu()), ku.bpv());
                    _WebFeatureCollection2007.Add(new Guid(ku.bpw()), ku.bpx());
                    _WebFeatureCollection2007.Add(new Guid(ku.bvm()), ku.bvn());
                    _WebFeatureCollection2007.Add(new Guid(ku.bpy()), ku.bpz());
                    _WebFeatureCollection2007.Add(new Guid(ku.bqa()), ku.bqb());
                    _WebFeatureCollection2007.Add(new Guid(ku.bqc()), ku.bqd());
                    _WebFeatureCollection2007.Add(new Guid(ku.bvo()), ku.bvp());
                    _WebFeatureCollection2007.Add(new Guid(ku.bvq()), ku.bvr());
                    _WebFeatureCollection2007.Add(new Guid(ku.bqe()), ku.bqf());
                    // Here the ku.bqg() key gets ku.bvs(), while the first-pass table holds
                    // ku.bqh() under it. Both tables are passed to AddMissingEntries with
                    // differing values for this key.
                    _WebFeatureCollection2007.Add(new Guid(ku.bqg()), ku.bvs());
                    _WebFeatureCollection2007.Add(new Guid(ku.bqi()), ku.bqj());
                    _WebFeatureCollection2007.Add(new Guid(ku.bvt()), ku.bvu());
                    _WebFeatureCollection2007.Add(new Guid(ku.bvv()), ku.bvw());
                    _WebFeatureCollection2007.Add(new Guid(ku.bqk()), ku.bql());
                    _WebFeatureCollection2007.Add(new Guid(ku.bvx()), ku.bvy());
                    _WebFeatureCollection2007.Add(new Guid(ku.bqm()), ku.bqn());
                    _WebFeatureCollection2007.Add(new Guid(ku.bvz()), ku.bwa());
                    _WebFeatureCollection2007.Add(new Guid(ku.bwb()), ku.bwc());
                    _WebFeatureCollection2007.Add(new Guid(ku.bwd()), ku.bwe());
                    _WebFeatureCollection2007.Add(new Guid(ku.bqo()), ku.bqp());
                    _WebFeatureCollection2007.Add(new Guid(ku.bwf()), ku.bwg());
                    _WebFeatureCollection2007.Add(new Guid(ku.bwh()), ku.bwi());
                    _WebFeatureCollection2007.Add(new Guid(ku.bwj()), ku.bwk());
                    // The ku.bqq() and ku.dyr() pairing is repeated unchanged from the first pass.
                    _WebFeatureCollection2007.Add(new Guid(ku.bqq()), ku.dyr());
                    _WebFeatureCollection2007.Add(new Guid(ku.bwl()), ku.bwm());
                    _WebFeatureCollection2007.Add(new Guid(ku.bqr()), ku.bqs());
                    _WebFeatureCollection2007.Add(new Guid(ku.bqt()), ku.bqu());
                    _WebFeatureCollection2007.Add(new Guid(ku.bqv()), ku.bqw());
                    _WebFeatureCollection2007.Add(new Guid(ku.bwn()), ku.bwo());
                    _WebFeatureCollection2007.Add(new Guid(ku.bwp()), ku.bwq());
                    _WebFeatureCollection2007.Add(new Guid(ku.bwr()), ku.bws());
                    _WebFeatureCollection2007.Add(new Guid(ku.bwt()), ku.bwu());
                    _WebFeatureCollection2007.Add(new Guid(ku.bwv()), ku.bww());
                    _WebFeatureCollection2007.Add(new Guid(ku.bqx()), ku.bqy());
                    // This is the final Add of the second pass and uses a key call the first pass
                    // never makes. If every Add succeeded, the fresh table now holds 180 entries.
                    _WebFeatureCollection2007.Add(new Guid(ku.bwx()), ku.bwy());
                    // Runs last so both tables are complete when it is called. The fresh table,
                    // passed first, is the one kept in the field and returned, so any change the
                    // call makes to it persists in the cache. Nothing keeps the first-pass table
                    // after this call, so its entries are reachable afterwards only if copied into
                    // the fresh table here.
                    AddMissingEntries(_WebFeatureCollection2007, earlierEntries);
                }
                // Returned whether freshly built or already cached. A caller that keeps an older
                // reference across a rebuild keeps the old table, because a rebuild assigns new
                // dictionaries instead of refilling the existing one.
                return _WebFeatureCollection2007;
            }
            // Only code inside the class can assign. Storing null or an empty table makes the next
            // get run both passes, while storing a non-empty table makes the getter return it
            // unchanged and never call ku.
            private set
            {
                // Stores the reference as given, with no check or copy, so the assigning code and
                // every later reader share the same dictionary.
                _WebFeatureCollection2007 = value;
            }
        }
    }
}
