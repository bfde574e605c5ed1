<?xml version="1.0" encoding="utf-8"?>
<ANN>
  <A>
    <C>3</C>
    <D>TradeNet maintenance on Sunday 02:00-04:00.
Please send your permits before then.</D>
  </A>
</ANN>
