/*
 * Lazily builds and caches a dictionary from Guid keys to strings, where both the key text and the
 * value of each pair come from calls on ku. The getter rebuilds only when the backing field is
 * null or empty. It fills one dictionary and sets it aside, then fills a second one with an
 * overlapping but different list of pairs, then passes both to AddMissingEntries with the second
 * one first. The second dictionary is what the field keeps and what each later read returns, so
 * all callers share one instance until it is emptied or replaced through the private setter. Key
 * parsing and Add can throw partway, and a throw leaves the pairs added so far in the field.
 */
using Core.SharePoint;
using System;
using System.Collections.Generic;

namespace Pelvera.Dockit.Planner.Core.SharePoint
{
    public partial class SPFeatureCache
    {
        /// <summary>
        /// Lookups are keyed by Guid, so a caller holding a string id has to convert it with new
        /// Guid or Guid.Parse before using TryGetValue or the indexer. Guid equality compares the
        /// parsed value, so braces, hyphens or letter case in either text do not affect a match.
        /// The indexer throws KeyNotFoundException for an absent key.
        /// </summary>
        public Dictionary<Guid, string> WebFeatureCollection2013
        {
            // Every read goes through this getter. The full rebuild runs on the first read, after
            // null is assigned, and after the cached dictionary has been emptied. Any other read
            // returns at once.
            get
            {
                // Both null and Count == 0 trigger the rebuild. For example, the first read finds
                // null and builds, and a second read finds the filled dictionary and goes straight
                // to the return. If a caller calls Clear on the dictionary it received, the next
                // read sees Count 0 and builds a fresh instance, and the caller is left holding
                // the cleared one.
                if (_WebFeatureCollection2013 == null || _WebFeatureCollection2013.Count == 0)
                {
                    // The first block is built in this instance. It ends up in earlierEntries
                    // rather than staying in the field.
                    _WebFeatureCollection2013 = new Dictionary<Guid, string>();

                    #region Category 00
                    // In each pair, the string from the first ku call is parsed by the
                    // Guid(string) constructor. That constructor accepts the standard Guid text
                    // formats, throws FormatException for anything else and throws
                    // ArgumentNullException for null. The second call supplies the value, which is
                    // stored unchanged. Dictionary.Add throws ArgumentException if the parsed key
                    // is already in this same dictionary.
                    _WebFeatureCollection2013.Add((new Guid(ku.є())), ku.ѕ());
                    _WebFeatureCollection2013.Add((new Guid(ku.і())), ku.ї());
                    _WebFeatureCollection2013.Add((new Guid(ku.ј())), ku.љ());
                    _WebFeatureCollection2013.Add((new Guid(ku.њ())), ku.ћ());
                    _WebFeatureCollection2013.Add((new Guid(ku.ќ())), ku.ў());
                    _WebFeatureCollection2013.Add((new Guid(ku.џ())), ku.Ґ());
                    _WebFeatureCollection2013.Add((new Guid(ku.ґ())), ku.Ғ());
                    _WebFeatureCollection2013.Add((new Guid(ku.ғ())), ku.Җ());
                    _WebFeatureCollection2013.Add((new Guid(ku.җ())), ku.Қ());
                    _WebFeatureCollection2013.Add((new Guid(ku.қ())), ku.Ҝ());
                    _WebFeatureCollection2013.Add((new Guid(ku.ҝ())), ku.Ң());
                    _WebFeatureCollection2013.Add((new Guid(ku.ң())), ku.Ү());
                    _WebFeatureCollection2013.Add((new Guid(ku.ү())), ku.Ұ());
                    _WebFeatureCollection2013.Add((new Guid(ku.ұ())), ku.Ҳ());
                    _WebFeatureCollection2013.Add((new Guid(ku.ҳ())), ku.Ҹ());
                    _WebFeatureCollection2013.Add((new Guid(ku.ҹ())), ku.Һ());
                    _WebFeatureCollection2013.Add((new Guid(ku.һ())), ku.Ә());
                    _WebFeatureCollection2013.Add((new Guid(ku.ә())), ku.Ө());
                    _WebFeatureCollection2013.Add((new Guid(ku.ө())), ku.bkk());
                    _WebFeatureCollection2013.Add((new Guid(ku.bkl())), ku.bkm());
                    _WebFeatureCollection2013.Add((new Guid(ku.bkn())), ku.bko());
                    _WebFeatureCollection2013.Add((new Guid(ku.bkp())), ku.bkq());
                    _WebFeatureCollection2013.Add((new Guid(ku.bkr())), ku.bks());
                    _WebFeatureCollection2013.Add((new Guid(ku.bkt())), ku.bku());
                    _WebFeatureCollection2013.Add((new Guid(ku.bkv())), ku.bkw());
                    _WebFeatureCollection2013.Add((new Guid(ku.bkx())), ku.bky());
                    _WebFeatureCollection2013.Add((new Guid(ku.bkz())), ku.bla());
                    _WebFeatureCollection2013.Add((new Guid(ku.blb())), ku.blc());
                    _WebFeatureCollection2013.Add((new Guid(ku.bld())), ku.ble());
                    _WebFeatureCollection2013.Add((new Guid(ku.blf())), ku.blg());
                    _WebFeatureCollection2013.Add((new Guid(ku.blh())), ku.bli());
                    _WebFeatureCollection2013.Add((new Guid(ku.blj())), ku.blk());
                    _WebFeatureCollection2013.Add((new Guid(ku.bll())), ku.blm());
                    _WebFeatureCollection2013.Add((new Guid(ku.bln())), ku.blo());
                    _WebFeatureCollection2013.Add((new Guid(ku.blp())), ku.blq());
                    _WebFeatureCollection2013.Add((new Guid(ku.blr())), ku.bls());
                    _WebFeatureCollection2013.Add((new Guid(ku.blt())), ku.blu());
                    _WebFeatureCollection2013.Add((new Guid(ku.blv())), ku.blw());
                    _WebFeatureCollection2013.Add((new Guid(ku.blx())), ku.bly());
                    _WebFeatureCollection2013.Add((new Guid(ku.blz())), ku.bma());
                    _WebFeatureCollection2013.Add((new Guid(ku.bmb())), ku.bmc());
                    _WebFeatureCollection2013.Add((new Guid(ku.bmd())), ku.bme());
                    _WebFeatureCollection2013.Add((new Guid(ku.bmf())), ku.bmg());
                    // Only the first block pairs ku.bmh with ku.bmi.
                    _WebFeatureCollection2013.Add((new Guid(ku.bmh())), ku.bmi());
                    _WebFeatureCollection2013.Add((new Guid(ku.bmj())), ku.bmk());
                    _WebFeatureCollection2013.Add((new Guid(ku.bml())), ku.bmm());
                    _WebFeatureCollection2013.Add((new Guid(ku.bmn())), ku.bmo());
                    _WebFeatureCollection2013.Add((new Guid(ku.bmp())), ku.bmq());
                    _WebFeatureCollection2013.Add((new Guid(ku.bmr())), ku.bms());
                    _WebFeatureCollection2013.Add((new Guid(ku.bmt())), ku.bmu());
                    _WebFeatureCollection2013.Add((new Guid(ku.bmv())), ku.bmw());
                    _WebFeatureCollection2013.Add((new Guid(ku.bmx())), ku.bmy());
                    _WebFeatureCollection2013.Add((new Guid(ku.bmz())), ku.bna());
                    _WebFeatureCollection2013.Add((new Guid(ku.bnb())), ku.bnc());
                    _WebFeatureCollection2013.Add((new Guid(ku.bnd())), ku.bne());
                    _WebFeatureCollection2013.Add((new Guid(ku.bnf())), ku.bng());
                    _WebFeatureCollection2013.Add((new Guid(ku.bnh())), ku.bni());
                    _WebFeatureCollection2013.Add((new Guid(ku.bnj())), ku.bnk());
                    _WebFeatureCollection2013.Add((new Guid(ku.bnl())), ku.bnm());
                    _WebFeatureCollection2013.Add((new Guid(ku.bnn())), ku.bno());
                    _WebFeatureCollection2013.Add((new Guid(ku.bnp())), ku.bnq());
                    _WebFeatureCollection2013.Add((new Guid(ku.bnr())), ku.bns());
                    _WebFeatureCollection2013.Add((new Guid(ku.bnt())), ku.bnu());
                    _WebFeatureCollection2013.Add((new Guid(ku.bnv())), ku.bnw());
                    _WebFeatureCollection2013.Add((new Guid(ku.bnx())), ku.bny());
                    _WebFeatureCollection2013.Add((new Guid(ku.bnz())), ku.boa());
                    _WebFeatureCollection2013.Add((new Guid(ku.bob())), ku.boc());
                    _WebFeatureCollection2013.Add((new Guid(ku.bod())), ku.boe());
                    _WebFeatureCollection2013.Add((new Guid(ku.bof())), ku.bog());
                    _WebFeatureCollection2013.Add((new Guid(ku.boh())), ku.boi());
                    _WebFeatureCollection2013.Add((new Guid(ku.boj())), ku.bok());
                    _WebFeatureCollection2013.Add((new Guid(ku.bol())), ku.bom());
                    _WebFeatureCollection2013.Add((new Guid(ku.bon())), ku.boo());
                    _WebFeatureCollection2013.Add((new Guid(ku.bop())), ku.boq());
                    _WebFeatureCollection2013.Add((new Guid(ku.bor())), ku.bos());
                    _WebFeatureCollection2013.Add((new Guid(ku.bot())), ku.bou());
                    _WebFeatureCollection2013.Add((new Guid(ku.bov())), ku.bow());
                    _WebFeatureCollection2013.Add((new Guid(ku.box())), ku.boy());
                    _WebFeatureCollection2013.Add((new Guid(ku.boz())), ku.bpa());
                    _WebFeatureCollection2013.Add((new Guid(ku.bpb())), ku.bpc());
                    _WebFeatureCollection2013.Add((new Guid(ku.bpd())), ku.bpe());
                    _WebFeatureCollection2013.Add((new Guid(ku.bpf())), ku.bpg());
                    _WebFeatureCollection2013.Add((new Guid(ku.bph())), ku.bpi());
                    _WebFeatureCollection2013.Add((new Guid(ku.bpj())), ku.bpk());
                    // The value comes from ku.dyq rather than from a call next to the key in
                    // sequence. The second block uses the same pairing, so this entry is the same
                    // in both dictionaries.
                    _WebFeatureCollection2013.Add((new Guid(ku.bpl())), ku.dyq());
                    _WebFeatureCollection2013.Add((new Guid(ku.bpm())), ku.bpn());
                    // This ku.bpo pair appears only in the first block.
                    _WebFeatureCollection2013.Add((new Guid(ku.bpo())), ku.bpp());
                    _WebFeatureCollection2013.Add((new Guid(ku.bpq())), ku.bpr());
                    _WebFeatureCollection2013.Add((new Guid(ku.bps())), ku.bpt());
                    _WebFeatureCollection2013.Add((new Guid(ku.bpu())), ku.bpv());
                    _WebFeatureCollection2013.Add((new Guid(ku.bpw())), ku.bpx());
                    _WebFeatureCollection2013.Add((new Guid(ku.bpy())), ku.bpz());
                    _WebFeatureCollection2013.Add((new Guid(ku.bqa())), ku.bqb());
                    _WebFeatureCollection2013.Add((new Guid(ku.bqc())), ku.bqd());
                    _WebFeatureCollection2013.Add((new Guid(ku.bqe())), ku.bqf());
                    // The first block pairs ku.bqg with ku.bqh, and this version of the entry
                    // survives only in earlierEntries.
                    _WebFeatureCollection2013.Add((new Guid(ku.bqg())), ku.bqh());
                    _WebFeatureCollection2013.Add((new Guid(ku.bqi())), ku.bqj());
                    _WebFeatureCollection2013.Add((new Guid(ku.bqk())), ku.bql());
                    _WebFeatureCollection2013.Add((new Guid(ku.bqm())), ku.bqn());
                    _WebFeatureCollection2013.Add((new Guid(ku.bqo())), ku.bqp());
                    // As with ku.dyq above, ku.dyr supplies the value for this key in both blocks.
                    _WebFeatureCollection2013.Add((new Guid(ku.bqq())), ku.dyr());
                    _WebFeatureCollection2013.Add((new Guid(ku.bqr())), ku.bqs());
                    _WebFeatureCollection2013.Add((new Guid(ku.bqt())), ku.bqu());
                    _WebFeatureCollection2013.Add((new Guid(ku.bqv())), ku.bqw());
                    // This ends the first block at 105 pairs. If any pair throws, the getter stops
                    // before earlierEntries is set. The field then keeps the pairs added so far,
                    // and the next read returns them without rebuilding, as long as there is at
                    // least one.
                    _WebFeatureCollection2013.Add((new Guid(ku.bqx())), ku.bqy());
                    // Setting the first dictionary aside and starting a new one lets the second
                    // block repeat most of the first block's key calls without Add raising
                    // ArgumentException for keys already present. earlierEntries exists only in
                    // this local until it is passed to AddMissingEntries.
                    Dictionary<Guid, string> earlierEntries = _WebFeatureCollection2013;
                    // From here until AddMissingEntries returns, the field refers to the partly
                    // filled second dictionary, and the first one is reachable only through
                    // earlierEntries.
                    _WebFeatureCollection2013 = new Dictionary<Guid, string>();
                    // The second block has 180 pairs. It follows the first block's order of shared
                    // key calls and inserts pairs with new key calls between them, starting with
                    // ku.bra. Lookups by key do not depend on this order.
                    _WebFeatureCollection2013.Add((new Guid(ku.є())), ku.ѕ());
                    _WebFeatureCollection2013.Add((new Guid(ku.і())), ku.ї());
                    // The key matches the third entry of the block, but the name comes from a
                    // different call than on that line. This later name is the one kept.
                    _WebFeatureCollection2013.Add((new Guid(ku.ј())), ku.bqz());
                    _WebFeatureCollection2013.Add((new Guid(ku.њ())), ku.ћ());
                    _WebFeatureCollection2013.Add((new Guid(ku.ќ())), ku.ў());
                    _WebFeatureCollection2013.Add((new Guid(ku.џ())), ku.Ґ());
                    _WebFeatureCollection2013.Add((new Guid(ku.ґ())), ku.Ғ());
                    _WebFeatureCollection2013.Add((new Guid(ku.ғ())), ku.Җ());
                    _WebFeatureCollection2013.Add((new Guid(ku.җ())), ku.Қ());
                    _WebFeatureCollection2013.Add((new Guid(ku.қ())), ku.Ҝ());
                    _WebFeatureCollection2013.Add((new Guid(ku.ҝ())), ku.Ң());
                    _WebFeatureCollection2013.Add((new Guid(ku.ң())), ku.Ү());
                    _WebFeatureCollection2013.Add((new Guid(ku.ү())), ku.Ұ());
                    _WebFeatureCollection2013.Add((new Guid(ku.ұ())), ku.Ҳ());
                    _WebFeatureCollection2013.Add((new Guid(ku.ҳ())), ku.Ҹ());
                    _WebFeatureCollection2013.Add((new Guid(ku.ҹ())), ku.Һ());
                    _WebFeatureCollection2013.Add((new Guid(ku.һ())), ku.Ә());
                    _WebFeatureCollection2013.Add((new Guid(ku.ә())), ku.Ө());
                    _WebFeatureCollection2013.Add((new Guid(ku.ө())), ku.bkk());
                    _WebFeatureCollection2013.Add((new Guid(ku.bkl())), ku.bkm());
                    _WebFeatureCollection2013.Add((new Guid(ku.bkn())), ku.bko());
                    _WebFeatureCollection2013.Add((new Guid(ku.bkp())), ku.bkq());
                    _WebFeatureCollection2013.Add((new Guid(ku.bkr())), ku.bks());
                    _WebFeatureCollection2013.Add((new Guid(ku.bkt())), ku.bku());
                    // This is the first key call that does not appear in the first block. Pairs
                    // like this one exist only in the second dictionary, so they are in the cached
                    // result directly, without going through AddMissingEntries.
                    _WebFeatureCollection2013.Add((new Guid(ku.bra())), ku.brb());
                    _WebFeatureCollection2013.Add((new Guid(ku.bkv())), ku.bkw());
                    _WebFeatureCollection2013.Add((new Guid(ku.bkx())), ku.bky());
                    // Another key call that is new to this block, placed between the shared ku.bkx
                    // and ku.bkz pairs.
                    _WebFeatureCollection2013.Add((new Guid(ku.brc())), ku.brd());
                    _WebFeatureCollection2013.Add((new Guid(ku.bkz())), ku.bla());
                    _WebFeatureCollection2013.Add((new Guid(ku.blb())), ku.blc());
                    _WebFeatureCollection2013.Add((new Guid(ku.bld())), ku.ble());
                    _WebFeatureCollection2013.Add((new Guid(ku.bre())), ku.brf());
                    _WebFeatureCollection2013.Add((new Guid(ku.blf())), ku.blg());
                    _WebFeatureCollection2013.Add((new Guid(ku.blh())), ku.bli());
                    _WebFeatureCollection2013.Add((new Guid(ku.brg())), ku.brh());
                    _WebFeatureCollection2013.Add((new Guid(ku.blj())), ku.blk());
                    _WebFeatureCollection2013.Add((new Guid(ku.bri())), ku.brj());
                    _WebFeatureCollection2013.Add((new Guid(ku.bll())), ku.blm());
                    // Three new key calls in a row (ku.brk, ku.brm, ku.bro) sit between the shared
                    // ku.bll and ku.bln pairs. Add checks their keys for duplicates only against
                    // this dictionary, not against earlierEntries.
                    _WebFeatureCollection2013.Add((new Guid(ku.brk())), ku.brl());
                    _WebFeatureCollection2013.Add((new Guid(ku.brm())), ku.brn());
                    _WebFeatureCollection2013.Add((new Guid(ku.bro())), ku.brp());
                    _WebFeatureCollection2013.Add((new Guid(ku.bln())), ku.blo());
                    _WebFeatureCollection2013.Add((new Guid(ku.blp())), ku.blq());
                    _WebFeatureCollection2013.Add((new Guid(ku.brq())), ku.brr());
                    _WebFeatureCollection2013.Add((new Guid(ku.brs())), ku.brt());
                    _WebFeatureCollection2013.Add((new Guid(ku.bru())), ku.brv());
                    _WebFeatureCollection2013.Add((new Guid(ku.blr())), ku.bls());
                    _WebFeatureCollection2013.Add((new Guid(ku.brw())), ku.brx());
                    _WebFeatureCollection2013.Add((new Guid(ku.blt())), ku.blu());
                    _WebFeatureCollection2013.Add((new Guid(ku.blv())), ku.blw());
                    _WebFeatureCollection2013.Add((new Guid(ku.blx())), ku.bly());
                    _WebFeatureCollection2013.Add((new Guid(ku.blz())), ku.bma());
                    _WebFeatureCollection2013.Add((new Guid(ku.bmb())), ku.bmc());
                    _WebFeatureCollection2013.Add((new Guid(ku.bmd())), ku.bme());
                    _WebFeatureCollection2013.Add((new Guid(ku.bry())), ku.brz());
                    _WebFeatureCollection2013.Add((new Guid(ku.bmf())), ku.bmg());
                    // Unlike in the first block, no ku.bmh pair comes before this one. At this
                    // point the cached dictionary has no entry added from ku.bmh, while
                    // earlierEntries still has one.
                    _WebFeatureCollection2013.Add((new Guid(ku.bmj())), ku.bmk());
                    _WebFeatureCollection2013.Add((new Guid(ku.bml())), ku.bmm());
                    _WebFeatureCollection2013.Add((new Guid(ku.bsa())), ku.bsb());
                    _WebFeatureCollection2013.Add((new Guid(ku.bmn())), ku.bmo());
                    _WebFeatureCollection2013.Add((new Guid(ku.bsc())), ku.bsd());
                    _WebFeatureCollection2013.Add((new Guid(ku.bmp())), ku.bmq());
                    _WebFeatureCollection2013.Add((new Guid(ku.bmr())), ku.bms());
                    _WebFeatureCollection2013.Add((new Guid(ku.bmt())), ku.bmu());
                    _WebFeatureCollection2013.Add((new Guid(ku.bmv())), ku.bmw());
                    _WebFeatureCollection2013.Add((new Guid(ku.bse())), ku.bsf());
                    _WebFeatureCollection2013.Add((new Guid(ku.bmx())), ku.bmy());
                    _WebFeatureCollection2013.Add((new Guid(ku.bsg())), ku.bsh());
                    _WebFeatureCollection2013.Add((new Guid(ku.bsi())), ku.bsj());
                    // New key calls are interleaved with shared ones throughout this stretch. A
                    // repeated key among the new ones would throw here and leave the field partly
                    // filled.
                    _WebFeatureCollection2013.Add((new Guid(ku.bsk())), ku.bsl());
                    _WebFeatureCollection2013.Add((new Guid(ku.bsm())), ku.bsn());
                    _WebFeatureCollection2013.Add((new Guid(ku.bmz())), ku.bna());
                    _WebFeatureCollection2013.Add((new Guid(ku.bso())), ku.bsp());
                    _WebFeatureCollection2013.Add((new Guid(ku.bsq())), ku.bsr());
                    _WebFeatureCollection2013.Add((new Guid(ku.bss())), ku.bst());
                    _WebFeatureCollection2013.Add((new Guid(ku.bsu())), ku.bsv());
                    _WebFeatureCollection2013.Add((new Guid(ku.bsw())), ku.bsx());
                    _WebFeatureCollection2013.Add((new Guid(ku.bsy())), ku.bsz());
                    _WebFeatureCollection2013.Add((new Guid(ku.bta())), ku.btb());
                    _WebFeatureCollection2013.Add((new Guid(ku.bnb())), ku.bnc());
                    _WebFeatureCollection2013.Add((new Guid(ku.btc())), ku.btd());
                    _WebFeatureCollection2013.Add((new Guid(ku.bnd())), ku.bne());
                    _WebFeatureCollection2013.Add((new Guid(ku.bte())), ku.btf());
                    _WebFeatureCollection2013.Add((new Guid(ku.bnf())), ku.bng());
                    _WebFeatureCollection2013.Add((new Guid(ku.btg())), ku.bth());
                    _WebFeatureCollection2013.Add((new Guid(ku.bnh())), ku.bni());
                    _WebFeatureCollection2013.Add((new Guid(ku.bti())), ku.btj());
                    _WebFeatureCollection2013.Add((new Guid(ku.btk())), ku.btl());
                    _WebFeatureCollection2013.Add((new Guid(ku.btm())), ku.btn());
                    _WebFeatureCollection2013.Add((new Guid(ku.bnj())), ku.bnk());
                    _WebFeatureCollection2013.Add((new Guid(ku.bnl())), ku.bnm());
                    _WebFeatureCollection2013.Add((new Guid(ku.bnn())), ku.bno());
                    _WebFeatureCollection2013.Add((new Guid(ku.bnp())), ku.bnq());
                    _WebFeatureCollection2013.Add((new Guid(ku.bnr())), ku.bns());
                    _WebFeatureCollection2013.Add((new Guid(ku.bnt())), ku.bnu());
                    _WebFeatureCollection2013.Add((new Guid(ku.bnv())), ku.bnw());
                    _WebFeatureCollection2013.Add((new Guid(ku.bnx())), ku.bny());
                    _WebFeatureCollection2013.Add((new Guid(ku.bnz())), ku.boa());
                    _WebFeatureCollection2013.Add((new Guid(ku.bob())), ku.boc());
                    // Between the shared ku.bob and ku.bod pairs, ku.bto adds one more key that
                    // exists only in this block.
                    _WebFeatureCollection2013.Add((new Guid(ku.bto())), ku.btp());
                    _WebFeatureCollection2013.Add((new Guid(ku.bod())), ku.boe());
                    _WebFeatureCollection2013.Add((new Guid(ku.bof())), ku.bog());
                    _WebFeatureCollection2013.Add((new Guid(ku.boh())), ku.boi());
                    _WebFeatureCollection2013.Add((new Guid(ku.btq())), ku.btr());
                    _WebFeatureCollection2013.Add((new Guid(ku.bts())), ku.btt());
                    _WebFeatureCollection2013.Add((new Guid(ku.btu())), ku.btv());
                    _WebFeatureCollection2013.Add((new Guid(ku.btw())), ku.btx());
                    _WebFeatureCollection2013.Add((new Guid(ku.boj())), ku.bok());
                    _WebFeatureCollection2013.Add((new Guid(ku.bol())), ku.bom());
                    _WebFeatureCollection2013.Add((new Guid(ku.bon())), ku.boo());
                    _WebFeatureCollection2013.Add((new Guid(ku.bty())), ku.btz());
                    _WebFeatureCollection2013.Add((new Guid(ku.bua())), ku.bub());
                    _WebFeatureCollection2013.Add((new Guid(ku.bop())), ku.boq());
                    _WebFeatureCollection2013.Add((new Guid(ku.buc())), ku.bud());
                    _WebFeatureCollection2013.Add((new Guid(ku.bue())), ku.buf());
                    _WebFeatureCollection2013.Add((new Guid(ku.bor())), ku.bos());
                    _WebFeatureCollection2013.Add((new Guid(ku.bug())), ku.buh());
                    _WebFeatureCollection2013.Add((new Guid(ku.bui())), ku.buj());
                    _WebFeatureCollection2013.Add((new Guid(ku.bot())), ku.bou());
                    _WebFeatureCollection2013.Add((new Guid(ku.bov())), ku.bow());
                    _WebFeatureCollection2013.Add((new Guid(ku.box())), ku.boy());
                    _WebFeatureCollection2013.Add((new Guid(ku.boz())), ku.bpa());
                    _WebFeatureCollection2013.Add((new Guid(ku.bpb())), ku.bpc());
                    _WebFeatureCollection2013.Add((new Guid(ku.bpd())), ku.bpe());
                    _WebFeatureCollection2013.Add((new Guid(ku.bpf())), ku.bpg());
                    // The shared ku.bpf and ku.bph pairs have ku.buk placed between them here. In
                    // the first block they are adjacent.
                    _WebFeatureCollection2013.Add((new Guid(ku.buk())), ku.bul());
                    _WebFeatureCollection2013.Add((new Guid(ku.bph())), ku.bpi());
                    _WebFeatureCollection2013.Add((new Guid(ku.bum())), ku.bun());
                    _WebFeatureCollection2013.Add((new Guid(ku.buo())), ku.bup());
                    _WebFeatureCollection2013.Add((new Guid(ku.bpj())), ku.bpk());
                    _WebFeatureCollection2013.Add((new Guid(ku.buq())), ku.bur());
                    _WebFeatureCollection2013.Add((new Guid(ku.bus())), ku.but());
                    // The pairing is the same as in the first block: the key comes from ku.bpl and
                    // the value from ku.dyq.
                    _WebFeatureCollection2013.Add((new Guid(ku.bpl())), ku.dyq());
                    _WebFeatureCollection2013.Add((new Guid(ku.bpm())), ku.bpn());
                    // The first block's ku.bpo pair is not repeated after ku.bpm, so only
                    // earlierEntries carries it.
                    _WebFeatureCollection2013.Add((new Guid(ku.buu())), ku.buv());
                    _WebFeatureCollection2013.Add((new Guid(ku.buw())), ku.bux());
                    _WebFeatureCollection2013.Add((new Guid(ku.buy())), ku.buz());
                    _WebFeatureCollection2013.Add((new Guid(ku.bva())), ku.bvb());
                    _WebFeatureCollection2013.Add((new Guid(ku.bvc())), ku.bvd());
                    _WebFeatureCollection2013.Add((new Guid(ku.bve())), ku.bvf());
                    _WebFeatureCollection2013.Add((new Guid(ku.bpq())), ku.bpr());
                    _WebFeatureCollection2013.Add((new Guid(ku.bvg())), ku.bvh());
                    _WebFeatureCollection2013.Add((new Guid(ku.bps())), ku.bpt());
                    _WebFeatureCollection2013.Add((new Guid(ku.bvi())), ku.bvj());
                    _WebFeatureCollection2013.Add((new Guid(ku.bvk())), ku.bvl());
                    _WebFeatureCollection2013.Add((new Guid(ku.bpu())), ku.bpv());
                    _WebFeatureCollection2013.Add((new Guid(ku.bpw())), ku.bpx());
                    _WebFeatureCollection2013.Add((new Guid(ku.bvm())), ku.bvn());
                    _WebFeatureCollection2013.Add((new Guid(ku.bpy())), ku.bpz());
                    _WebFeatureCollection2013.Add((new Guid(ku.bqa())), ku.bqb());
                    _WebFeatureCollection2013.Add((new Guid(ku.bqc())), ku.bqd());
                    _WebFeatureCollection2013.Add((new Guid(ku.bvo())), ku.bvp());
                    _WebFeatureCollection2013.Add((new Guid(ku.bvq())), ku.bvr());
                    _WebFeatureCollection2013.Add((new Guid(ku.bqe())), ku.bqf());
                    // Here ku.bqg takes its value from ku.bvs, while the first block paired it
                    // with ku.bqh. When those two calls give different strings, the two
                    // dictionaries disagree on this key, and the field holds this block's value.
                    _WebFeatureCollection2013.Add((new Guid(ku.bqg())), ku.bvs());
                    _WebFeatureCollection2013.Add((new Guid(ku.bqi())), ku.bqj());
                    _WebFeatureCollection2013.Add((new Guid(ku.bvt())), ku.bvu());
                    _WebFeatureCollection2013.Add((new Guid(ku.bvv())), ku.bvw());
                    _WebFeatureCollection2013.Add((new Guid(ku.bqk())), ku.bql());
                    _WebFeatureCollection2013.Add((new Guid(ku.bvx())), ku.bvy());
                    _WebFeatureCollection2013.Add((new Guid(ku.bqm())), ku.bqn());
                    _WebFeatureCollection2013.Add((new Guid(ku.bvz())), ku.bwa());
                    _WebFeatureCollection2013.Add((new Guid(ku.bwb())), ku.bwc());
                    _WebFeatureCollection2013.Add((new Guid(ku.bwd())), ku.bwe());
                    _WebFeatureCollection2013.Add((new Guid(ku.bqo())), ku.bqp());
                    _WebFeatureCollection2013.Add((new Guid(ku.bwf())), ku.bwg());
                    _WebFeatureCollection2013.Add((new Guid(ku.bwh())), ku.bwi());
                    _WebFeatureCollection2013.Add((new Guid(ku.bwj())), ku.bwk());
                    // ku.dyr again supplies the value for ku.bqq, matching the first block.
                    _WebFeatureCollection2013.Add((new Guid(ku.bqq())), ku.dyr());
                    _WebFeatureCollection2013.Add((new Guid(ku.bwl())), ku.bwm());
                    _WebFeatureCollection2013.Add((new Guid(ku.bqr())), ku.bqs());
                    _WebFeatureCollection2013.Add((new Guid(ku.bqt())), ku.bqu());
                    _WebFeatureCollection2013.Add((new Guid(ku.bqv())), ku.bqw());
                    _WebFeatureCollection2013.Add((new Guid(ku.bwn())), ku.bwo());
                    _WebFeatureCollection2013.Add((new Guid(ku.bwp())), ku.bwq());
                    _WebFeatureCollection2013.Add((new Guid(ku.bwr())), ku.bws());
                    _WebFeatureCollection2013.Add((new Guid(ku.bwt())), ku.bwu());
                    _WebFeatureCollection2013.Add((new Guid(ku.bwv())), ku.bww());
                    _WebFeatureCollection2013.Add((new Guid(ku.bqx())), ku.bqy());
                    // This is the last pair of the second block. Every Add above must succeed for
                    // execution to reach AddMissingEntries.
                    _WebFeatureCollection2013.Add((new Guid(ku.bwx())), ku.bwy());
                    #endregion
                    // AddMissingEntries receives the cached second dictionary first and
                    // earlierEntries second. It runs only on this rebuild path, never when the
                    // getter finds a dictionary that is already filled. Whatever it changes in its
                    // first argument is what this read and later reads return, because the field
                    // still refers to that same instance.
                    AddMissingEntries(_WebFeatureCollection2013, earlierEntries);
                }
                // The getter returns the cached instance itself, not a copy. A caller's Add or
                // Remove therefore changes what every later reader sees, and removing the last
                // entry makes the next read rebuild.
                return _WebFeatureCollection2013;
            }
            // Only code in SPFeatureCache, across all its partial parts, can replace the cache.
            // Assigning null or an empty dictionary makes the next read rebuild. Any non-empty
            // dictionary assigned here is returned as it is, without either block or
            // AddMissingEntries being applied.
            private set { _WebFeatureCollection2013 = value; }
        }
    }
}
