/*
 * Lazily builds and caches a lookup from Guid keys to string values, with every key and value
 * taken from a parameterless getter on ku. A read that finds the backing field null or empty fills
 * a first table and sets it aside as earlierEntries. It then fills a second, larger table directly
 * into the field and passes both tables to AddMissingEntries, the field's table first. Later reads
 * return that same cached instance without rebuilding, as long as it holds at least one entry. The
 * backing field is the only state shared between reads, and the private setter writes straight to
 * it.
 */
using System;
using System.Collections.Generic;
using Core.SharePoint;

namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    public partial class SPFeatureCache
    {
        /// <summary>
        /// Hands out the cached dictionary itself, not a copy, so a caller that adds, removes or
        /// clears entries changes what every later reader gets. Clearing it down to Count 0 makes
        /// the next read run the whole two-table build again.
        /// </summary>
        public Dictionary<Guid, string> WebFeatureCollection2016
        {
            // The full build runs only when the guard below passes. Otherwise a read is just a
            // field read and a return of the instance already stored.
            get
            {
                // Null covers the never-built case, and Count == 0 covers a field that was given
                // an empty dictionary through the setter or cleared by a caller. Example: a field
                // holding 192 entries fails the guard and is returned as is. A field holding 0
                // entries passes, and both tables are rebuilt from scratch, replacing that empty
                // instance.
                if (_WebFeatureCollection2016 == null || _WebFeatureCollection2016.Count == 0)
                {
                    // The field is pointed at the new table before any Add runs, so it holds the
                    // partly built table throughout. If an Add throws midway, the field keeps the
                    // entries added so far. With one or more such entries, the next read returns
                    // that partial table instead of rebuilding; with none, it rebuilds.
                    _WebFeatureCollection2016 = new Dictionary<Guid, string>();
                    // Each line parses the key getter's string with new Guid(string), which throws
                    // FormatException for text not in a Guid format and ArgumentNullException for
                    // null, and then reads the value getter. Dictionary.Add throws
                    // ArgumentException when the parsed Guid is already a key, so the key getters
                    // within one table must yield distinct Guids. Two strings that differ only in
                    // hex letter case or surrounding braces parse to the same Guid and would
                    // collide.
                    _WebFeatureCollection2016.Add(new Guid(ku.є()), ku.ѕ());
                    _WebFeatureCollection2016.Add(new Guid(ku.і()), ku.ї());
                    // In this first table the key from ku.ј() is paired with ku.љ(). The second
                    // table pairs the same key with ku.bqz(), so the two tables disagree on this
                    // key's value.
                    _WebFeatureCollection2016.Add(new Guid(ku.ј()), ku.љ());
                    _WebFeatureCollection2016.Add(new Guid(ku.њ()), ku.ћ());
                    _WebFeatureCollection2016.Add(new Guid(ku.ќ()), ku.ў());
                    _WebFeatureCollection2016.Add(new Guid(ku.џ()), ku.Ґ());
                    _WebFeatureCollection2016.Add(new Guid(ku.ґ()), ku.Ғ());
                    _WebFeatureCollection2016.Add(new Guid(ku.ғ()), ku.Җ());
                    _WebFeatureCollection2016.Add(new Guid(ku.җ()), ku.Қ());
                    _WebFeatureCollection2016.Add(new Guid(ku.қ()), ku.Ҝ());
                    _WebFeatureCollection2016.Add(new Guid(ku.ҝ()), ku.Ң());
                    _WebFeatureCollection2016.Add(new Guid(ku.ң()), ku.Ү());
                    _WebFeatureCollection2016.Add(new Guid(ku.ү()), ku.Ұ());
                    _WebFeatureCollection2016.Add(new Guid(ku.ұ()), ku.Ҳ());
                    _WebFeatureCollection2016.Add(new Guid(ku.ҳ()), ku.Ҹ());
                    _WebFeatureCollection2016.Add(new Guid(ku.ҹ()), ku.Һ());
                    _WebFeatureCollection2016.Add(new Guid(ku.һ()), ku.Ә());
                    _WebFeatureCollection2016.Add(new Guid(ku.ә()), ku.Ө());
                    // From here on, key and value getter names stop following neighbouring
                    // positions: ku.ө() pairs with ku.bkk(), and further down ku.bpl() pairs with
                    // ku.dyq(). Each pairing is fixed only by the line it sits on, so moving a
                    // getter call to another line changes which value a key maps to.
                    _WebFeatureCollection2016.Add(new Guid(ku.ө()), ku.bkk());
                    _WebFeatureCollection2016.Add(new Guid(ku.bkl()), ku.bkm());
                    _WebFeatureCollection2016.Add(new Guid(ku.bkn()), ku.bko());
                    _WebFeatureCollection2016.Add(new Guid(ku.bkp()), ku.bkq());
                    _WebFeatureCollection2016.Add(new Guid(ku.bkr()), ku.bks());
                    _WebFeatureCollection2016.Add(new Guid(ku.bkt()), ku.bku());
                    _WebFeatureCollection2016.Add(new Guid(ku.bkv()), ku.bkw());
                    _WebFeatureCollection2016.Add(new Guid(ku.bkx()), ku.bky());
                    _WebFeatureCollection2016.Add(new Guid(ku.bkz()), ku.bla());
                    _WebFeatureCollection2016.Add(new Guid(ku.blb()), ku.blc());
                    _WebFeatureCollection2016.Add(new Guid(ku.bld()), ku.ble());
                    _WebFeatureCollection2016.Add(new Guid(ku.blf()), ku.blg());
                    _WebFeatureCollection2016.Add(new Guid(ku.blh()), ku.bli());
                    _WebFeatureCollection2016.Add(new Guid(ku.blj()), ku.blk());
                    _WebFeatureCollection2016.Add(new Guid(ku.bll()), ku.blm());
                    _WebFeatureCollection2016.Add(new Guid(ku.bln()), ku.blo());
                    // Keys from the ci and cj getter groups are interleaved at fixed spots among
                    // the bl through bq groups. The second table keeps nine of the eleven such
                    // keys added here, so changing one of these pairs usually means changing its
                    // twin line there as well.
                    _WebFeatureCollection2016.Add(new Guid(ku.cit()), ku.ciu());
                    _WebFeatureCollection2016.Add(new Guid(ku.blp()), ku.blq());
                    _WebFeatureCollection2016.Add(new Guid(ku.blr()), ku.bls());
                    _WebFeatureCollection2016.Add(new Guid(ku.blt()), ku.blu());
                    _WebFeatureCollection2016.Add(new Guid(ku.blv()), ku.blw());
                    _WebFeatureCollection2016.Add(new Guid(ku.blx()), ku.bly());
                    _WebFeatureCollection2016.Add(new Guid(ku.blz()), ku.bma());
                    _WebFeatureCollection2016.Add(new Guid(ku.bmb()), ku.bmc());
                    _WebFeatureCollection2016.Add(new Guid(ku.bmd()), ku.bme());
                    _WebFeatureCollection2016.Add(new Guid(ku.bmf()), ku.bmg());
                    _WebFeatureCollection2016.Add(new Guid(ku.bmj()), ku.bmk());
                    _WebFeatureCollection2016.Add(new Guid(ku.bml()), ku.bmm());
                    _WebFeatureCollection2016.Add(new Guid(ku.bmn()), ku.bmo());
                    _WebFeatureCollection2016.Add(new Guid(ku.bmp()), ku.bmq());
                    _WebFeatureCollection2016.Add(new Guid(ku.bmr()), ku.bms());
                    _WebFeatureCollection2016.Add(new Guid(ku.bmt()), ku.bmu());
                    _WebFeatureCollection2016.Add(new Guid(ku.bmv()), ku.bmw());
                    _WebFeatureCollection2016.Add(new Guid(ku.bmx()), ku.bmy());
                    _WebFeatureCollection2016.Add(new Guid(ku.civ()), ku.ciw());
                    _WebFeatureCollection2016.Add(new Guid(ku.bmz()), ku.bna());
                    _WebFeatureCollection2016.Add(new Guid(ku.cix()), ku.ciy());
                    _WebFeatureCollection2016.Add(new Guid(ku.bnb()), ku.bnc());
                    _WebFeatureCollection2016.Add(new Guid(ku.bnd()), ku.bne());
                    _WebFeatureCollection2016.Add(new Guid(ku.bnf()), ku.bng());
                    _WebFeatureCollection2016.Add(new Guid(ku.bnh()), ku.bni());
                    _WebFeatureCollection2016.Add(new Guid(ku.ciz()), ku.cja());
                    _WebFeatureCollection2016.Add(new Guid(ku.bnj()), ku.bnk());
                    _WebFeatureCollection2016.Add(new Guid(ku.bnl()), ku.bnm());
                    _WebFeatureCollection2016.Add(new Guid(ku.bnn()), ku.bno());
                    _WebFeatureCollection2016.Add(new Guid(ku.cjb()), ku.cjc());
                    _WebFeatureCollection2016.Add(new Guid(ku.bnp()), ku.bnq());
                    _WebFeatureCollection2016.Add(new Guid(ku.bnr()), ku.bns());
                    _WebFeatureCollection2016.Add(new Guid(ku.bnt()), ku.bnu());
                    _WebFeatureCollection2016.Add(new Guid(ku.bnv()), ku.bnw());
                    _WebFeatureCollection2016.Add(new Guid(ku.bnx()), ku.bny());
                    _WebFeatureCollection2016.Add(new Guid(ku.cjd()), ku.cje());
                    _WebFeatureCollection2016.Add(new Guid(ku.bnz()), ku.boa());
                    _WebFeatureCollection2016.Add(new Guid(ku.bob()), ku.boc());
                    _WebFeatureCollection2016.Add(new Guid(ku.bod()), ku.boe());
                    _WebFeatureCollection2016.Add(new Guid(ku.bof()), ku.bog());
                    _WebFeatureCollection2016.Add(new Guid(ku.boh()), ku.boi());
                    _WebFeatureCollection2016.Add(new Guid(ku.boj()), ku.bok());
                    _WebFeatureCollection2016.Add(new Guid(ku.bol()), ku.bom());
                    _WebFeatureCollection2016.Add(new Guid(ku.bon()), ku.boo());
                    _WebFeatureCollection2016.Add(new Guid(ku.cjf()), ku.cjg());
                    _WebFeatureCollection2016.Add(new Guid(ku.bop()), ku.boq());
                    _WebFeatureCollection2016.Add(new Guid(ku.bor()), ku.bos());
                    _WebFeatureCollection2016.Add(new Guid(ku.bot()), ku.bou());
                    _WebFeatureCollection2016.Add(new Guid(ku.bov()), ku.bow());
                    _WebFeatureCollection2016.Add(new Guid(ku.box()), ku.boy());
                    _WebFeatureCollection2016.Add(new Guid(ku.cjh()), ku.cji());
                    _WebFeatureCollection2016.Add(new Guid(ku.bpb()), ku.bpc());
                    _WebFeatureCollection2016.Add(new Guid(ku.bpd()), ku.bpe());
                    _WebFeatureCollection2016.Add(new Guid(ku.bpf()), ku.bpg());
                    _WebFeatureCollection2016.Add(new Guid(ku.bph()), ku.bpi());
                    _WebFeatureCollection2016.Add(new Guid(ku.bpj()), ku.bpk());
                    // ku.bpl() maps to ku.dyq() and, further down, ku.bqq() maps to ku.dyr(). The
                    // second table repeats both pairings unchanged.
                    _WebFeatureCollection2016.Add(new Guid(ku.bpl()), ku.dyq());
                    _WebFeatureCollection2016.Add(new Guid(ku.bpm()), ku.bpn());
                    _WebFeatureCollection2016.Add(new Guid(ku.bpq()), ku.bpr());
                    _WebFeatureCollection2016.Add(new Guid(ku.bps()), ku.bpt());
                    _WebFeatureCollection2016.Add(new Guid(ku.bpu()), ku.bpv());
                    _WebFeatureCollection2016.Add(new Guid(ku.bpw()), ku.bpx());
                    // The key from ku.cib() is added only in this first table. The second table
                    // has no Add for it, so when AddMissingEntries is called, this pair is held
                    // only by earlierEntries.
                    _WebFeatureCollection2016.Add(new Guid(ku.cib()), ku.cic());
                    _WebFeatureCollection2016.Add(new Guid(ku.bpy()), ku.bpz());
                    _WebFeatureCollection2016.Add(new Guid(ku.bqa()), ku.bqb());
                    _WebFeatureCollection2016.Add(new Guid(ku.bqc()), ku.bqd());
                    _WebFeatureCollection2016.Add(new Guid(ku.bqe()), ku.bqf());
                    // ku.bqg() maps to ku.bqh() here but to ku.bvs() in the second table. This is
                    // another key, like the one from ku.ј(), whose value differs between the two
                    // tables.
                    _WebFeatureCollection2016.Add(new Guid(ku.bqg()), ku.bqh());
                    _WebFeatureCollection2016.Add(new Guid(ku.bqi()), ku.bqj());
                    _WebFeatureCollection2016.Add(new Guid(ku.cjj()), ku.cjk());
                    _WebFeatureCollection2016.Add(new Guid(ku.bqk()), ku.bql());
                    _WebFeatureCollection2016.Add(new Guid(ku.bqm()), ku.bqn());
                    _WebFeatureCollection2016.Add(new Guid(ku.bqo()), ku.bqp());
                    _WebFeatureCollection2016.Add(new Guid(ku.bqq()), ku.dyr());
                    _WebFeatureCollection2016.Add(new Guid(ku.bqr()), ku.bqs());
                    _WebFeatureCollection2016.Add(new Guid(ku.bqv()), ku.bqw());
                    _WebFeatureCollection2016.Add(new Guid(ku.bqx()), ku.bqy());
                    // Last Add of the first table, which has 112 Add calls in all, so a successful
                    // run sets aside 112 entries. The key from ku.cjl(), like the one from
                    // ku.cib(), has no Add anywhere in the second table.
                    _WebFeatureCollection2016.Add(new Guid(ku.cjl()), ku.cjm());
                    // Holds a reference to the finished first table before the field is pointed at
                    // a fresh dictionary. Without this local, the first table could not be reached
                    // after the next assignment and could not be handed to AddMissingEntries.
                    Dictionary<Guid, string> earlierEntries = _WebFeatureCollection2016;
                    // From here the field holds the second table. If an Add below throws, the
                    // field keeps only the second table's entries so far, the first table is
                    // dropped along with the local, and AddMissingEntries is never reached. If
                    // that leaves the field empty, the next read rebuilds both tables.
                    _WebFeatureCollection2016 = new Dictionary<Guid, string>();
                    // The second table starts with the same pairs as the first and then slots new
                    // keys between them in a fixed order; for example, ku.brc() sits between
                    // ku.bkx() and ku.bkz(). It has 192 Add calls, so a successful run holds 192
                    // entries before AddMissingEntries is called.
                    _WebFeatureCollection2016.Add(new Guid(ku.є()), ku.ѕ());
                    _WebFeatureCollection2016.Add(new Guid(ku.і()), ku.ї());
                    // Here the key from ku.ј() takes ku.bqz() instead of ku.љ(). Because this is
                    // the table kept in the field, ku.bqz() is the value callers read for that key
                    // unless AddMissingEntries replaces it.
                    _WebFeatureCollection2016.Add(new Guid(ku.ј()), ku.bqz());
                    _WebFeatureCollection2016.Add(new Guid(ku.њ()), ku.ћ());
                    _WebFeatureCollection2016.Add(new Guid(ku.ќ()), ku.ў());
                    _WebFeatureCollection2016.Add(new Guid(ku.џ()), ku.Ґ());
                    _WebFeatureCollection2016.Add(new Guid(ku.ґ()), ku.Ғ());
                    _WebFeatureCollection2016.Add(new Guid(ku.ғ()), ku.Җ());
                    _WebFeatureCollection2016.Add(new Guid(ku.җ()), ku.Қ());
                    _WebFeatureCollection2016.Add(new Guid(ku.қ()), ku.Ҝ());
                    _WebFeatureCollection2016.Add(new Guid(ku.ҝ()), ku.Ң());
                    _WebFeatureCollection2016.Add(new Guid(ku.ң()), ku.Ү());
                    _WebFeatureCollection2016.Add(new Guid(ku.ү()), ku.Ұ());
                    _WebFeatureCollection2016.Add(new Guid(ku.ұ()), ku.Ҳ());
                    _WebFeatureCollection2016.Add(new Guid(ku.ҳ()), ku.Ҹ());
                    _WebFeatureCollection2016.Add(new Guid(ku.ҹ()), ku.Һ());
                    _WebFeatureCollection2016.Add(new Guid(ku.һ()), ku.Ә());
                    _WebFeatureCollection2016.Add(new Guid(ku.ә()), ku.Ө());
                    _WebFeatureCollection2016.Add(new Guid(ku.ө()), ku.bkk());
                    _WebFeatureCollection2016.Add(new Guid(ku.bkl()), ku.bkm());
                    _WebFeatureCollection2016.Add(new Guid(ku.bkn()), ku.bko());
                    _WebFeatureCollection2016.Add(new Guid(ku.bkp()), ku.bkq());
                    _WebFeatureCollection2016.Add(new Guid(ku.bkr()), ku.bks());
                    _WebFeatureCollection2016.Add(new Guid(ku.bkt()), ku.bku());
                    _WebFeatureCollection2016.Add(new Guid(ku.bkv()), ku.bkw());
                    _WebFeatureCollection2016.Add(new Guid(ku.bkx()), ku.bky());
                    // This is the first key new to the second table. Keys from the br, bs, bt, bu,
                    // bv, bw and ck getter groups, and several cj keys such as ku.cjn(), appear
                    // only in this table and not in earlierEntries.
                    _WebFeatureCollection2016.Add(new Guid(ku.brc()), ku.brd());
                    _WebFeatureCollection2016.Add(new Guid(ku.bkz()), ku.bla());
                    _WebFeatureCollection2016.Add(new Guid(ku.blb()), ku.blc());
                    _WebFeatureCollection2016.Add(new Guid(ku.bld()), ku.ble());
                    _WebFeatureCollection2016.Add(new Guid(ku.bre()), ku.brf());
                    _WebFeatureCollection2016.Add(new Guid(ku.blf()), ku.blg());
                    _WebFeatureCollection2016.Add(new Guid(ku.blh()), ku.bli());
                    _WebFeatureCollection2016.Add(new Guid(ku.brg()), ku.brh());
                    _WebFeatureCollection2016.Add(new Guid(ku.blj()), ku.blk());
                    _WebFeatureCollection2016.Add(new Guid(ku.bri()), ku.brj());
                    _WebFeatureCollection2016.Add(new Guid(ku.bll()), ku.blm());
                    _WebFeatureCollection2016.Add(new Guid(ku.brk()), ku.brl());
                    _WebFeatureCollection2016.Add(new Guid(ku.bro()), ku.brp());
                    _WebFeatureCollection2016.Add(new Guid(ku.cjn()), ku.cjo());
                    _WebFeatureCollection2016.Add(new Guid(ku.bln()), ku.blo());
                    _WebFeatureCollection2016.Add(new Guid(ku.cit()), ku.ciu());
                    _WebFeatureCollection2016.Add(new Guid(ku.blp()), ku.blq());
                    _WebFeatureCollection2016.Add(new Guid(ku.brs()), ku.brt());
                    _WebFeatureCollection2016.Add(new Guid(ku.bru()), ku.brv());
                    _WebFeatureCollection2016.Add(new Guid(ku.blr()), ku.bls());
                    _WebFeatureCollection2016.Add(new Guid(ku.brw()), ku.brx());
                    _WebFeatureCollection2016.Add(new Guid(ku.blt()), ku.blu());
                    _WebFeatureCollection2016.Add(new Guid(ku.blv()), ku.blw());
                    // ku.cjp() is paired with ku.й(). As everywhere else in both tables, only this
                    // line ties that key to that value.
                    _WebFeatureCollection2016.Add(new Guid(ku.cjp()), ku.й());
                    _WebFeatureCollection2016.Add(new Guid(ku.blx()), ku.bly());
                    _WebFeatureCollection2016.Add(new Guid(ku.cjq()), ku.cjr());
                    _WebFeatureCollection2016.Add(new Guid(ku.blz()), ku.bma());
                    _WebFeatureCollection2016.Add(new Guid(ku.bmb()), ku.bmc());
                    _WebFeatureCollection2016.Add(new Guid(ku.bmd()), ku.bme());
                    _WebFeatureCollection2016.Add(new Guid(ku.cjs()), ku.cjt());
                    _WebFeatureCollection2016.Add(new Guid(ku.bry()), ku.brz());
                    _WebFeatureCollection2016.Add(new Guid(ku.bmf()), ku.bmg());
                    _WebFeatureCollection2016.Add(new Guid(ku.cju()), ku.cjv());
                    _WebFeatureCollection2016.Add(new Guid(ku.bmj()), ku.bmk());
                    _WebFeatureCollection2016.Add(new Guid(ku.bml()), ku.bmm());
                    _WebFeatureCollection2016.Add(new Guid(ku.bsa()), ku.bsb());
                    _WebFeatureCollection2016.Add(new Guid(ku.bmn()), ku.bmo());
                    _WebFeatureCollection2016.Add(new Guid(ku.bsc()), ku.bsd());
                    _WebFeatureCollection2016.Add(new Guid(ku.bmp()), ku.bmq());
                    _WebFeatureCollection2016.Add(new Guid(ku.bmr()), ku.bms());
                    _WebFeatureCollection2016.Add(new Guid(ku.bmt()), ku.bmu());
                    _WebFeatureCollection2016.Add(new Guid(ku.bmv()), ku.bmw());
                    _WebFeatureCollection2016.Add(new Guid(ku.bse()), ku.bsf());
                    _WebFeatureCollection2016.Add(new Guid(ku.bmx()), ku.bmy());
                    _WebFeatureCollection2016.Add(new Guid(ku.bsg()), ku.bsh());
                    _WebFeatureCollection2016.Add(new Guid(ku.bsi()), ku.bsj());
                    _WebFeatureCollection2016.Add(new Guid(ku.bsk()), ku.bsl());
                    _WebFeatureCollection2016.Add(new Guid(ku.bsm()), ku.bsn());
                    _WebFeatureCollection2016.Add(new Guid(ku.civ()), ku.ciw());
                    _WebFeatureCollection2016.Add(new Guid(ku.bmz()), ku.bna());
                    _WebFeatureCollection2016.Add(new Guid(ku.bsq()), ku.bsr());
                    _WebFeatureCollection2016.Add(new Guid(ku.bss()), ku.bst());
                    _WebFeatureCollection2016.Add(new Guid(ku.bsu()), ku.bsv());
                    _WebFeatureCollection2016.Add(new Guid(ku.cjw()), ku.cjx());
                    _WebFeatureCollection2016.Add(new Guid(ku.bsy()), ku.bsz());
                    _WebFeatureCollection2016.Add(new Guid(ku.bta()), ku.btb());
                    _WebFeatureCollection2016.Add(new Guid(ku.cix()), ku.ciy());
                    _WebFeatureCollection2016.Add(new Guid(ku.bnb()), ku.bnc());
                    _WebFeatureCollection2016.Add(new Guid(ku.btc()), ku.btd());
                    _WebFeatureCollection2016.Add(new Guid(ku.bnd()), ku.bne());
                    _WebFeatureCollection2016.Add(new Guid(ku.cjy()), ku.cjz());
                    _WebFeatureCollection2016.Add(new Guid(ku.bte()), ku.btf());
                    _WebFeatureCollection2016.Add(new Guid(ku.bnf()), ku.bng());
                    _WebFeatureCollection2016.Add(new Guid(ku.btg()), ku.bth());
                    _WebFeatureCollection2016.Add(new Guid(ku.bnh()), ku.bni());
                    _WebFeatureCollection2016.Add(new Guid(ku.bti()), ku.btj());
                    _WebFeatureCollection2016.Add(new Guid(ku.btk()), ku.btl());
                    _WebFeatureCollection2016.Add(new Guid(ku.ciz()), ku.cja());
                    _WebFeatureCollection2016.Add(new Guid(ku.btm()), ku.btn());
                    _WebFeatureCollection2016.Add(new Guid(ku.bnj()), ku.bnk());
                    _WebFeatureCollection2016.Add(new Guid(ku.bnl()), ku.bnm());
                    _WebFeatureCollection2016.Add(new Guid(ku.bnn()), ku.bno());
                    _WebFeatureCollection2016.Add(new Guid(ku.cjb()), ku.cjc());
                    _WebFeatureCollection2016.Add(new Guid(ku.bnp()), ku.bnq());
                    _WebFeatureCollection2016.Add(new Guid(ku.bnr()), ku.bns());
                    _WebFeatureCollection2016.Add(new Guid(ku.cka()), ku.ckb());
                    _WebFeatureCollection2016.Add(new Guid(ku.bnt()), ku.bnu());
                    _WebFeatureCollection2016.Add(new Guid(ku.bnv()), ku.bnw());
                    _WebFeatureCollection2016.Add(new Guid(ku.bnx()), ku.bny());
                    _WebFeatureCollection2016.Add(new Guid(ku.cjd()), ku.cje());
                    _WebFeatureCollection2016.Add(new Guid(ku.bnz()), ku.boa());
                    _WebFeatureCollection2016.Add(new Guid(ku.bob()), ku.boc());
                    _WebFeatureCollection2016.Add(new Guid(ku.bto()), ku.btp());
                    _WebFeatureCollection2016.Add(new Guid(ku.bod()), ku.boe());
                    _WebFeatureCollection2016.Add(new Guid(ku.bof()), ku.bog());
                    _WebFeatureCollection2016.Add(new Guid(ku.boh()), ku.boi());
                    _WebFeatureCollection2016.Add(new Guid(ku.ckc()), ku.ckd());
                    _WebFeatureCollection2016.Add(new Guid(ku.bts()), ku.btt());
                    _WebFeatureCollection2016.Add(new Guid(ku.btu()), ku.btv());
                    _WebFeatureCollection2016.Add(new Guid(ku.btw()), ku.btx());
                    _WebFeatureCollection2016.Add(new Guid(ku.boj()), ku.bok());
                    _WebFeatureCollection2016.Add(new Guid(ku.bol()), ku.bom());
                    _WebFeatureCollection2016.Add(new Guid(ku.cke()), ku.ckf());
                    _WebFeatureCollection2016.Add(new Guid(ku.bon()), ku.boo());
                    _WebFeatureCollection2016.Add(new Guid(ku.cjf()), ku.cjg());
                    _WebFeatureCollection2016.Add(new Guid(ku.ckg()), ku.ckh());
                    _WebFeatureCollection2016.Add(new Guid(ku.bua()), ku.bub());
                    _WebFeatureCollection2016.Add(new Guid(ku.bop()), ku.boq());
                    _WebFeatureCollection2016.Add(new Guid(ku.buc()), ku.bud());
                    _WebFeatureCollection2016.Add(new Guid(ku.bor()), ku.bos());
                    _WebFeatureCollection2016.Add(new Guid(ku.bug()), ku.buh());
                    _WebFeatureCollection2016.Add(new Guid(ku.bui()), ku.buj());
                    _WebFeatureCollection2016.Add(new Guid(ku.bot()), ku.bou());
                    _WebFeatureCollection2016.Add(new Guid(ku.bov()), ku.bow());
                    _WebFeatureCollection2016.Add(new Guid(ku.box()), ku.boy());
                    _WebFeatureCollection2016.Add(new Guid(ku.cjh()), ku.cji());
                    _WebFeatureCollection2016.Add(new Guid(ku.bpb()), ku.bpc());
                    _WebFeatureCollection2016.Add(new Guid(ku.bpd()), ku.bpe());
                    _WebFeatureCollection2016.Add(new Guid(ku.bpf()), ku.bpg());
                    _WebFeatureCollection2016.Add(new Guid(ku.buk()), ku.bul());
                    _WebFeatureCollection2016.Add(new Guid(ku.cki()), ku.ckj());
                    _WebFeatureCollection2016.Add(new Guid(ku.bph()), ku.bpi());
                    _WebFeatureCollection2016.Add(new Guid(ku.bum()), ku.bun());
                    _WebFeatureCollection2016.Add(new Guid(ku.bpj()), ku.bpk());
                    _WebFeatureCollection2016.Add(new Guid(ku.buq()), ku.bur());
                    _WebFeatureCollection2016.Add(new Guid(ku.ckk()), ku.ckl());
                    _WebFeatureCollection2016.Add(new Guid(ku.bpl()), ku.dyq());
                    _WebFeatureCollection2016.Add(new Guid(ku.bpm()), ku.bpn());
                    _WebFeatureCollection2016.Add(new Guid(ku.buu()), ku.buv());
                    _WebFeatureCollection2016.Add(new Guid(ku.buw()), ku.bux());
                    _WebFeatureCollection2016.Add(new Guid(ku.bva()), ku.bvb());
                    _WebFeatureCollection2016.Add(new Guid(ku.ckm()), ku.ckn());
                    _WebFeatureCollection2016.Add(new Guid(ku.cko()), ku.ckp());
                    _WebFeatureCollection2016.Add(new Guid(ku.bvc()), ku.bvd());
                    _WebFeatureCollection2016.Add(new Guid(ku.bve()), ku.bvf());
                    _WebFeatureCollection2016.Add(new Guid(ku.bpq()), ku.bpr());
                    _WebFeatureCollection2016.Add(new Guid(ku.bvg()), ku.bvh());
                    _WebFeatureCollection2016.Add(new Guid(ku.ckq()), ku.ckr());
                    _WebFeatureCollection2016.Add(new Guid(ku.bps()), ku.bpt());
                    _WebFeatureCollection2016.Add(new Guid(ku.bpu()), ku.bpv());
                    _WebFeatureCollection2016.Add(new Guid(ku.bpw()), ku.bpx());
                    // In the first table, the key from ku.cib() sits between ku.bpw() and
                    // ku.bpy(). This table has no such line, and the key from ku.bvm() takes that
                    // position instead.
                    _WebFeatureCollection2016.Add(new Guid(ku.bvm()), ku.bvn());
                    _WebFeatureCollection2016.Add(new Guid(ku.bpy()), ku.bpz());
                    _WebFeatureCollection2016.Add(new Guid(ku.cks()), ku.ckt());
                    _WebFeatureCollection2016.Add(new Guid(ku.bqa()), ku.bqb());
                    _WebFeatureCollection2016.Add(new Guid(ku.bqc()), ku.bqd());
                    _WebFeatureCollection2016.Add(new Guid(ku.bvo()), ku.bvp());
                    _WebFeatureCollection2016.Add(new Guid(ku.bvq()), ku.bvr());
                    _WebFeatureCollection2016.Add(new Guid(ku.bqe()), ku.bqf());
                    // ku.bqg() now maps to ku.bvs() rather than the first table's ku.bqh(). As
                    // with the key from ku.ј(), the value from this second table is the one stored
                    // in the field.
                    _WebFeatureCollection2016.Add(new Guid(ku.bqg()), ku.bvs());
                    _WebFeatureCollection2016.Add(new Guid(ku.bqi()), ku.bqj());
                    _WebFeatureCollection2016.Add(new Guid(ku.cjj()), ku.cjk());
                    _WebFeatureCollection2016.Add(new Guid(ku.bvt()), ku.bvu());
                    _WebFeatureCollection2016.Add(new Guid(ku.bvv()), ku.bvw());
                    _WebFeatureCollection2016.Add(new Guid(ku.bqk()), ku.bql());
                    _WebFeatureCollection2016.Add(new Guid(ku.bvx()), ku.bvy());
                    _WebFeatureCollection2016.Add(new Guid(ku.bqm()), ku.bqn());
                    _WebFeatureCollection2016.Add(new Guid(ku.bvz()), ku.bwa());
                    _WebFeatureCollection2016.Add(new Guid(ku.bwb()), ku.bwc());
                    _WebFeatureCollection2016.Add(new Guid(ku.bwd()), ku.bwe());
                    _WebFeatureCollection2016.Add(new Guid(ku.cku()), ku.ckv());
                    _WebFeatureCollection2016.Add(new Guid(ku.bqo()), ku.bqp());
                    _WebFeatureCollection2016.Add(new Guid(ku.bwf()), ku.bwg());
                    _WebFeatureCollection2016.Add(new Guid(ku.bwh()), ku.bwi());
                    _WebFeatureCollection2016.Add(new Guid(ku.bwj()), ku.bwk());
                    _WebFeatureCollection2016.Add(new Guid(ku.bqq()), ku.dyr());
                    _WebFeatureCollection2016.Add(new Guid(ku.bwl()), ku.bwm());
                    _WebFeatureCollection2016.Add(new Guid(ku.bqr()), ku.bqs());
                    _WebFeatureCollection2016.Add(new Guid(ku.bqv()), ku.bqw());
                    _WebFeatureCollection2016.Add(new Guid(ku.bwn()), ku.bwo());
                    _WebFeatureCollection2016.Add(new Guid(ku.bwp()), ku.bwq());
                    _WebFeatureCollection2016.Add(new Guid(ku.bwr()), ku.bws());
                    _WebFeatureCollection2016.Add(new Guid(ku.bwt()), ku.bwu());
                    _WebFeatureCollection2016.Add(new Guid(ku.bwv()), ku.bww());
                    _WebFeatureCollection2016.Add(new Guid(ku.bqx()), ku.bqy());
                    // Last Add of the second table. Unlike the first table, it does not end with
                    // the key from ku.cjl(), which has no Add anywhere in this table.
                    _WebFeatureCollection2016.Add(new Guid(ku.bwx()), ku.bwy());
                    // Runs only after both tables are fully built, with the field's dictionary as
                    // the first argument and earlierEntries as the second. The field is already
                    // set, so any entries this call adds to or removes from that instance are what
                    // this read and later reads return. An exception from the call escapes the
                    // getter and leaves the field holding the second table as built.
                    AddMissingEntries(_WebFeatureCollection2016, earlierEntries);
                }
                // Returns the field, not a local, so the result is the second table as
                // AddMissingEntries left it on a build, and the same non-empty cached instance on
                // later reads.
                return _WebFeatureCollection2016;
            }
            // Writes the field directly, with no build and no check. Assigning null or an empty
            // dictionary makes the next get rebuild both tables. Assigning a non-empty dictionary
            // makes every later get return it unchanged instead of the built tables.
            private set { _WebFeatureCollection2016 = value; }
        }
    }
}
