namespace c
{
/// <summary>
/// The rest of the hidden string table: its data (h) and encoding (e) are not among the sources,
/// so nothing is decoded; every accessor the program calls is declared and answers an empty string.
/// </summary>
internal sealed partial class awx {
  private static readonly byte[] h = new byte[0];

  private static class e {
    internal static string GetString(byte[] table, int offset, int length) { return string.Empty; }
  }

  internal static string mda() { return string.Empty; }
  internal static string mdg() { return string.Empty; }
  internal static string mdn() { return string.Empty; }
  internal static string mdr() { return string.Empty; }
  internal static string mds() { return string.Empty; }
  internal static string met() { return string.Empty; }
  internal static string mke() { return string.Empty; }
  internal static string mlo() { return string.Empty; }
  internal static string mlq() { return string.Empty; }
  internal static string mlr() { return string.Empty; }
  internal static string mls() { return string.Empty; }
  internal static string mlu() { return string.Empty; }
  internal static string mlv() { return string.Empty; }
  internal static string mmj() { return string.Empty; }
  internal static string mml() { return string.Empty; }
  internal static string mmv() { return string.Empty; }
  internal static string mmy() { return string.Empty; }
  internal static string mnh() { return string.Empty; }
  internal static string mno() { return string.Empty; }
  internal static string mnp() { return string.Empty; }
  internal static string mns() { return string.Empty; }
  internal static string mnu() { return string.Empty; }
  internal static string mnx() { return string.Empty; }
  internal static string mny() { return string.Empty; }
  internal static string mnz() { return string.Empty; }
  internal static string moa() { return string.Empty; }
  internal static string mob() { return string.Empty; }
  internal static string mog() { return string.Empty; }
  internal static string moh() { return string.Empty; }
  internal static string mow() { return string.Empty; }
  internal static string mpv() { return string.Empty; }
  internal static string mpw() { return string.Empty; }
  internal static string mpx() { return string.Empty; }
  internal static string mpy() { return string.Empty; }
  internal static string mpz() { return string.Empty; }
  internal static string mqa() { return string.Empty; }
  internal static string mqb() { return string.Empty; }
  internal static string mqc() { return string.Empty; }
  internal static string mqd() { return string.Empty; }
  internal static string mqe() { return string.Empty; }
  internal static string mqf() { return string.Empty; }
  internal static string mqg() { return string.Empty; }
  internal static string mqh() { return string.Empty; }
  internal static string mqi() { return string.Empty; }
  internal static string mqj() { return string.Empty; }
  internal static string mqk() { return string.Empty; }
  internal static string mql() { return string.Empty; }
  internal static string mqn() { return string.Empty; }
  internal static string mqu() { return string.Empty; }
  internal static string mrc() { return string.Empty; }
  internal static string mtj() { return string.Empty; }
  internal static string mtk() { return string.Empty; }
  internal static string mtl() { return string.Empty; }
  internal static string mtm() { return string.Empty; }
  internal static string mtn() { return string.Empty; }
  internal static string mto() { return string.Empty; }
  internal static string mtp() { return string.Empty; }
  internal static string mtq() { return string.Empty; }
  internal static string mtr() { return string.Empty; }
  internal static string mts() { return string.Empty; }
  internal static string mtt() { return string.Empty; }
  internal static string mtu() { return string.Empty; }
  internal static string mtv() { return string.Empty; }
  internal static string mtw() { return string.Empty; }
  internal static string mtx() { return string.Empty; }
  internal static string mty() { return string.Empty; }
  internal static string mtz() { return string.Empty; }
  internal static string mua() { return string.Empty; }
  internal static string mub() { return string.Empty; }
  internal static string muc() { return string.Empty; }
  internal static string mud() { return string.Empty; }
  internal static string mue() { return string.Empty; }
  internal static string muf() { return string.Empty; }
  internal static string mug() { return string.Empty; }
  internal static string muh() { return string.Empty; }
  internal static string mui() { return string.Empty; }
  internal static string muj() { return string.Empty; }
  internal static string muk() { return string.Empty; }
  internal static string mul() { return string.Empty; }
  internal static string mum() { return string.Empty; }
  internal static string mun() { return string.Empty; }
  internal static string muo() { return string.Empty; }
  internal static string mup() { return string.Empty; }
  internal static string muq() { return string.Empty; }
  internal static string mur() { return string.Empty; }
  internal static string mus() { return string.Empty; }
  internal static string mut() { return string.Empty; }
  internal static string muu() { return string.Empty; }
  internal static string muv() { return string.Empty; }
  internal static string muw() { return string.Empty; }
  internal static string mux() { return string.Empty; }
  internal static string muy() { return string.Empty; }
  internal static string mva() { return string.Empty; }
  internal static string mye() { return string.Empty; }
  internal static string myg() { return string.Empty; }
  internal static string myh() { return string.Empty; }
  internal static string myi() { return string.Empty; }
  internal static string myj() { return string.Empty; }
  internal static string nfi() { return string.Empty; }
  internal static string nif() { return string.Empty; }
  internal static string nol() { return string.Empty; }
  internal static string nsy() { return string.Empty; }
  internal static string nzj() { return string.Empty; }
  internal static string ofu() { return string.Empty; }
  internal static string ona() { return string.Empty; }
  internal static string onb() { return string.Empty; }
  internal static string ost() { return string.Empty; }
  internal static string qhy() { return string.Empty; }
  internal static string qhz() { return string.Empty; }
  internal static string qia() { return string.Empty; }
  internal static string qib() { return string.Empty; }
  internal static string qic() { return string.Empty; }
  internal static string qig() { return string.Empty; }
  internal static string qih() { return string.Empty; }
  internal static string qii() { return string.Empty; }
  internal static string qij() { return string.Empty; }
  internal static string qpw() { return string.Empty; }
  internal static string vau() { return string.Empty; }
  internal static string ªЄ() { return string.Empty; }
  internal static string Β() { return string.Empty; }
  internal static string Џ() { return string.Empty; }
  internal static string л() { return string.Empty; }
}
}
